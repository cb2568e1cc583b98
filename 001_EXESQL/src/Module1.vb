''' <summary>
''' Collects shared helpers for a Windows Forms program: a startup entry point, INI file reading and
''' writing through the ANSI kernel32 profile APIs, and file and directory operations that turn
''' exceptions into Boolean results. It also has helpers to launch external programs and a timed
''' wait. Main optionally shows the first command-line argument and then runs the frmExeSql form.
''' The other members keep no shared state, so callers may use them in any order. The process
''' starters return the child's exit code only when asked to wait.
''' </summary>
Module Module1
  Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
  Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFileName As String) As Integer
  Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
  Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Long, ByVal bInheritHandle As Long, ByVal dwProcessId As Long) As Long
  Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Long) As Long
  Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Long, ByVal lpExitCode As Long) As Long

  Public Const PROCESS_QUERY_INFOMATION As Long = &H400
  Public Const STILL_ACTIVE As Long = &H103

  Public Sub Main(ByVal args As String())
    ' The second test always holds, so only a non-empty argument list decides whether the first
    ' argument is shown before the form starts.
    If Not (args.Length = 0) AndAlso args.Count() >= 0 Then
      MsgBox(args(0))
    End If
    Application.Run(New frmExeSql())
  End Sub

  Public Function Inifile_Read(ByVal pFile As String, ByVal pApp As String, ByVal pKey As String) As String
    ' A 255-space buffer caps a read value at 254 characters, because the API reserves one slot
    ' for the terminating null.
    Dim wText As String = Space(255)
    Dim RC As Integer
    Inifile_Read = ""
    Dim [Default] As String = ""
    ' RC is the number of characters copied, so an empty or missing key gives 0 and the function
    ' returns "".
    RC = GetPrivateProfileString(pApp, pKey, [Default], wText, wText.Length, pFile)
    ' For the value abc, RC is 3 and the buffer holds abc followed by a null, so InStr returns 4
    ' and Left keeps 3 characters.
    If RC <> 0 Then Inifile_Read = Left(wText, InStr(wText, vbNullChar) - 1)
  End Function
  Public Sub Inifile_Write(ByVal pFile As String, ByVal pApp As String, ByVal pKey As String, ByVal pParam As String)
    ' The API's success code is discarded, so a failed write goes unnoticed by the caller.
    Call WritePrivateProfileString(pApp, pKey, pParam, pFile)
  End Sub
  Public Function CopyFile(ByVal pSourceFile As String, ByVal pDestFile As String, ByVal pOvrFile As Boolean) As Boolean
    Dim pFunc As Boolean = True
    Try
      ' Any copy failure, including an existing target when pOvrFile is False, becomes False
      ' instead of an exception.
      System.IO.File.Copy(pSourceFile, pDestFile, pOvrFile)
    Catch ex As Exception
      pFunc = False
    End Try
    Return pFunc
  End Function
  Public Function FileMove(ByVal pSourceFile As String, ByVal pDestFile As String) As Boolean
    Try
      Dim pFunc As Boolean = True
      ' When the destination already exists, nothing is moved and True is still returned.
      If System.IO.File.Exists(pDestFile) = False Then
        ' Se non esiste vado a spostare il file della destinazione
        Try
          System.IO.File.Move(pSourceFile, pDestFile)
        Catch ex As Exception
          pFunc = False
        End Try
      End If
      Return pFunc
    Catch ex As Exception
    End Try
  End Function
  Public Function DeleteFile(ByVal pDelFile As String) As Boolean
    Try
      Dim pFunc As Boolean = True
      Try
        ' File.Delete does not throw for a path that does not exist, so that case reports True.
        System.IO.File.Delete(pDelFile)
      Catch ex As Exception
        pFunc = False
      End Try
      Return pFunc
    Catch ex As Exception
    End Try
  End Function
  Public Function FileExists(ByVal pCheckFile As String) As Boolean
    Try
      Dim pFunc As Boolean = True
      If System.IO.File.Exists(pCheckFile) Then
        pFunc = True
      Else
        pFunc = False
      End If
      Return pFunc
    Catch ex As Exception
    End Try
  End Function
  Public Function CreateDirectory(pCrtDir As String) As Boolean
    Dim pFunc As Boolean = True
    Try
      System.IO.Directory.CreateDirectory(pCrtDir)
    Catch ex As Exception
      pFunc = False
    End Try
    Return pFunc
  End Function
  Public Function DirectoryExists(ByVal pCheckDir As String) As Boolean
    Try
      Dim pFunc As Boolean = True
      If System.IO.Directory.Exists(pCheckDir) Then
        pFunc = True
      Else
        pFunc = False
      End If
      Return pFunc
    Catch ex As Exception
    End Try
  End Function
  Public Function GetAllFiles(pDir As String, pPattern As String, ByRef pFiles As ArrayList) As Boolean
    Try
      Dim pList() As String
      ' Only the top directory is searched, and the matches are appended to the caller's list
      ' without clearing it, so earlier entries also count toward True.
      pList = System.IO.Directory.GetFiles(pDir, pPattern)
      pFiles.AddRange(pList)
      If pFiles.Count > 0 Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function
  Public Function PrevInstance() As Boolean
    Try
      ' The count includes the current process, so more than one match means another copy with the
      ' same process name is running.
      If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
    End Try
  End Function
  Public Function Process_Start(ByVal pExecPg As String, Optional ByVal Para As String = "", Optional ByVal pWait As Boolean = False) As Integer
    Process_Start = 0
    Try
      ' Return code
      Dim wp, Rc As Object
      ' Work var
      Dim wPath As Object
      ' Create a new process
      wp = CreateObject("WScript.Shell")
      wPath = pExecPg & " " & Para
      ' Window style 0 runs the command hidden. When pWait is True, Run blocks and returns the
      ' program's exit code; otherwise it returns 0 at once.
      Rc = wp.Run(wPath, 0, pWait)
      Process_Start = Rc
    Catch ex As Exception
      Process_Start = -1
      MsgBox(ex.Message)
    Finally

    End Try
  End Function
  Public Function Process_Start1(ByVal pExecPg As String, Optional ByVal Para As String = "", Optional ByVal pWait As Boolean = False) As Integer
    Process_Start1 = 0
    Dim procStartInfo As System.Diagnostics.ProcessStartInfo
    Dim proc As System.Diagnostics.Process = Nothing
    procStartInfo = New System.Diagnostics.ProcessStartInfo
    procStartInfo.FileName = pExecPg
    procStartInfo.UseShellExecute = True
    ' With shell execute, "runas" asks for elevation. If the user declines, Start throws and the
    ' result is -1.
    procStartInfo.Verb = "runas"
    procStartInfo.Arguments = Para
    Try
      proc = System.Diagnostics.Process.Start(procStartInfo)
      ' Without waiting, the result stays 0 even though the program's exit code is unknown.
      If pWait = True Then
        proc.WaitForExit()
        Process_Start1 = proc.ExitCode
      End If
    Catch ex As Exception
      Process_Start1 = -1
    Finally
      ' This cleanup runs whether Start succeeded or threw, releasing the process handle once a
      ' process object exists.
      If Not proc Is Nothing Then
        proc.Refresh()
        proc.Close()
        proc.Dispose()
        System.GC.Collect()
      End If
    End Try
  End Function
  Public Function Process_Wait(ByVal pWtime As Integer) As Integer
    Process_Wait = 0
    Dim Chrono As New Stopwatch
    Try
      With Chrono
        .Start()
        ' The loop checks the time after each pass, so pWtime 0 still sleeps once, and pWtime 2
        ' ends after about 20 passes of 100 ms.
        Do 'exit this loop after pWtime seconds.
          System.Threading.Thread.Sleep(100) 'sleeping the main thread is not
          ' Pumping messages between short sleeps keeps the form responsive while the wait runs.
          Application.DoEvents() 'what causes the UI to lock. message proccessing   'did.
        Loop Until .ElapsedMilliseconds >= pWtime * 1000
        .Stop()
      End With
    Catch ex As Exception
      Process_Wait = -1
    Finally
      Chrono = Nothing
    End Try
  End Function
End Module
