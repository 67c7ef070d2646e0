Imports System.IO

Module LogModule

    Dim logDir As String = Application.StartupPath & "\log"
    Dim logFileName As String = "upgrade.log"

    Dim fileStream As FileStream
    Dim streamWriter As StreamWriter

    Sub OpenFile()
        Try
            If (Not My.Computer.FileSystem.DirectoryExists(logDir)) Then
                My.Computer.FileSystem.CreateDirectory(logDir)
            End If
            Dim fullFileName As String = logDir & "\" & logFileName
            ' An existing log is appended to, so entries from earlier runs are kept.
            If (File.Exists(fullFileName)) Then
                fileStream = New FileStream(fullFileName, FileMode.Append, FileAccess.Write)
            Else
                fileStream = New FileStream(fullFileName, FileMode.Create, FileAccess.Write)
            End If
            streamWriter = New StreamWriter(fileStream)
        Catch ex As Exception
            streamWriter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reopens and closes the file for every entry, so each line is on disk as soon as this
    ''' returns; an entry is dropped when the file can't be opened.
    ''' </summary>
    Sub WriteLog(strComments As String)
        OpenFile()
        If streamWriter Is Nothing Then Exit Sub
        streamWriter.WriteLine(Now.ToString & ": " & strComments)
        CloseFile()
    End Sub

    Sub CloseFile()
        streamWriter.Close()
        fileStream.Close()
    End Sub
End Module
