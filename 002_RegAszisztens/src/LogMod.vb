''' <summary>
''' Appends timestamped lines to a log file in a "log" subfolder of the application directory,
''' opening and closing the file for every entry. Log builds the line, OpenFile fills the shared
''' stream fields, and CloseFile releases them, so the three run in that order within each call. Any
''' failure shows an error box and ends the whole application.
''' </summary>
Module LogMod
     Dim logDir As String = My.Application.Info.DirectoryPath
     Dim logFileName As String = "regisztrator.log"
     ''' <summary>
     ''' Both stream fields are shared module state: OpenFile assigns them, and Log and CloseFile
     ''' use them.
     ''' </summary>
     Dim fileStream As System.IO.FileStream
     Dim streamWriter As System.IO.StreamWriter

     Public Sub Log(ByVal txt As String, Optional ByVal fLog As Boolean = False)

          Try

               ' The folder is checked on every call, so OpenFile can create the file even if the
               ' folder was removed while the program runs.
               If Not My.Computer.FileSystem.DirectoryExists(logDir & "\log") Then
                    My.Computer.FileSystem.CreateDirectory(logDir & "\log")
               End If

               Dim curTime As String = Now.ToString
               Dim logTxt As String

               If Not fLog Then
                    logTxt = "[" & curTime & "] " & txt
               Else
                    ' With fLog set, a marker follows the timestamp, e.g. "[time] *** FLOG: text".
                    logTxt = "[" & curTime & "] *** FLOG: " & txt
               End If

               OpenFile()
               streamWriter.WriteLine(logTxt)
               CloseFile()
          Catch ex As Exception
               ' End after the message box stops the whole program, so a logging failure is never
               ' silently ignored.
               MsgBox("### HIBA (kód: LogMod-001) " & ex.Message, MsgBoxStyle.Critical, "Hiba!")
               End
          End Try
     End Sub

     Public Sub OpenFile()
          Try
               Dim FN As String = logDir & "\log\" & logFileName
               ' Create is used only when the file is absent, so existing entries are never
               ' truncated.
               If System.IO.File.Exists(FN) Then
                    fileStream = New System.IO.FileStream(FN, System.IO.FileMode.Append, System.IO.FileAccess.Write)
               Else
                    fileStream = New System.IO.FileStream(FN, System.IO.FileMode.Create, System.IO.FileAccess.Write)
               End If
               streamWriter = New System.IO.StreamWriter(fileStream)
          Catch ex As Exception
               MsgBox("### HIBA (kód: LogMod-002) " & ex.Message, MsgBoxStyle.Critical, "Hiba!")
               End
          End Try
     End Sub
     Public Sub CloseFile()
          Try
               ' The writer is closed first so its buffered text reaches the file before the
               ' stream closes.
               streamWriter.Close()
               fileStream.Close()
          Catch ex As Exception
               MsgBox("### HIBA (kód: LogMod-003) " & ex.Message, MsgBoxStyle.Critical, "Hiba!")
               End
          End Try
     End Sub
End Module
