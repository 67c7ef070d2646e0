Imports System.Net
Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Global state shared by the update steps, which call one another and end the process with End on
''' fatal errors. The checks run before the shared fields they depend on are used: dirChk needs
''' startExe already set, the server path must be loaded before any download, and the file lists
''' must be parsed before downloading or copying.
''' </summary>
Module MainModuel
    Public Const prgID As String = "reg_aszisztens"
    Public startExe As String
    Public appP As String = ""
    Public serverPath As String
    Public localVer As Double
    Public serverVer As Double
    ''' <summary>
    ''' File names from upgrade.xml. This array runs in parallel with filePathList, so the same
    ''' index describes one entry. A name is downloaded into tmp under that name and copied to
    ''' filePathList(i) &amp; fileList(i).
    ''' </summary>
    Dim fileList() As String
    ''' <summary>
    ''' Target folders relative to appP. Each is joined to its file name with no separator added, so
    ''' a value is expected to end with a backslash, as "xml\" does in versionCopy.
    ''' </summary>
    Dim filePathList() As String
    ''' <summary>
    ''' Index of the file now being downloaded. downloadFiles starts from it, and
    ''' client_DownloadCompleted advances it, so the downloads run one after another.
    ''' </summary>
    Dim actFileIndex As Integer = 0
    ''' <summary>
    ''' Carries the result of whichever step set it last. loadFileList sets it True when the list
    ''' was parsed, and copyFiles sets it True when every file was copied.
    ''' </summary>
    Public fileProc As Boolean

    ''' <summary>
    ''' Validates the install before anything else runs. If server.xml or startExe is missing, every
    ''' missing item goes into one message and the program ends. The tmp folder is created because
    ''' each later download writes into it.
    ''' </summary>
    Public Sub dirChk()
        Try
            appP = My.Application.Info.DirectoryPath
            WriteLog("### appP=" & appP)

            Dim st As String = ""
            If Not My.Computer.FileSystem.FileExists(appP & "\xml\server.xml") Then
                st = st & "- '\xml\server.xml' fájl" & vbCr
            End If

            If Not My.Computer.FileSystem.FileExists(appP & "\" & startExe) Then
                st = st & "- '" & startExe & "' fájl" & vbCr
            End If

            If st <> "" Then
                st = "A program az alábbi fájlokat és/vagy mappákat nem találta:" & vbCr & st & "A fájlok nélkül a program működésre képtelen, ezért kilép."
                WriteLog(st)
                MsgBox(st, vbCritical, "Hiba! Hiányzó vagy sérült fájlok.")
                End
            End If

            If Not My.Computer.FileSystem.DirectoryExists(appP & "\tmp") Then
                My.Computer.FileSystem.CreateDirectory(appP & "\tmp")
            End If

        Catch err As Exception
            MsgBox(err.Message, vbCritical, "Programhiba...")
            WriteLog("Hiba! " & err.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' InnerText of the whole document joins all of its text nodes. The server path must therefore
    ''' end with "/" because "reg_aszisztens/..." is appended directly to it.
    ''' </summary>
    Public Sub loadServerPath()
        Try
            Dim xmlDok As New XmlDocument
            xmlDok.Load(appP & "\xml\server.xml")
            serverPath = xmlDok.InnerText

        Catch err As Exception
            MsgBox(err.Message, vbCritical, "Programhiba...")
            WriteLog("Hiba! " & err.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Encodes a version as major*1000+minor. For example, 2.15 becomes 2015. When no local
    ''' version.xml exists the default is 1.0, which is 1000. Ordering holds only while minor stays
    ''' below 1000.
    ''' </summary>
    Public Sub loadLocalVer()
        Try
            Dim major As Integer
            Dim minor As Integer
            Dim xmlDok As New XmlDocument

            If My.Computer.FileSystem.FileExists(appP & "\xml\version.xml") Then
                xmlDok.Load(appP & "\xml\version.xml")
                ' FirstChild is the document's first top-level node, and the indexer then picks
                ' its child element by name. The text is converted implicitly to Integer, so
                ' non-numeric text throws and ends the program.
                major = xmlDok.FirstChild("major").InnerText
                minor = xmlDok.FirstChild("minor").InnerText
            Else
                major = "1"
                minor = "0"
            End If

            localVer = major * 1000 + minor
        Catch err As Exception
            MsgBox(err.Message, vbCritical, "Programhiba...")
            WriteLog("Hiba! " & err.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Reads the server version downloaded into tmp. Unlike the local version, a missing or
    ''' unreadable file does not end the program; it yields 0. That value is below any version this
    ''' module computes from non-negative parts.
    ''' </summary>
    Public Sub loadServerVer()
        Dim major As Integer
        Dim minor As Integer
        Dim xmlDok As New XmlDocument

        Try
            If My.Computer.FileSystem.FileExists(appP & "\tmp\version.xml") Then
                xmlDok.Load(appP & "\tmp\version.xml")
                major = xmlDok.FirstChild("major").InnerText
                minor = xmlDok.FirstChild("minor").InnerText

                serverVer = major * 1000 + minor
                WriteLog("Az 'tmp\version.xml' fájl betöltve.")
                WriteLog("Verzió a szerveren: " & major.ToString & "." & minor.ToString)
            Else
                WriteLog("Az 'tmp\version.xml' fájl nem található.")
                serverVer = 0
            End If
        Catch err As Exception
            WriteLog("Hiba az tmp\version.xml beolvasása közben (" & err.Message & ")")
            WriteLog("Hiba! " & err.Message)
            serverVer = 0
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the previous tmp copy first so that loadServerVer cannot read a stale file. On a
    ''' download failure the updater skips the update, launches startExe and ends.
    ''' </summary>
    Public Sub downloadServerVer()
        Try
            Dim fPath As String = serverPath & "reg_aszisztens/version.xml"

            delExistFile(appP & "\tmp\version.xml")
            WriteLog("Fájl letöltése innen: " & fPath)
            WriteLog("Fájl letöltése ide: " & appP & "\tmp\version.xml")
            My.Computer.Network.DownloadFile(fPath, appP & "\tmp\version.xml")
            WriteLog("Sikeres volt a version.xml letöltése.")
        Catch err As Exception
            WriteLog("Sikertelen volt a version.xml fájl letöltése. (" & err.Message & ")")
            WriteLog("Hiba! " & err.Message)
            MsgBox("Sikertelen volt a version.xml fájl letöltése. (" & err.Message & ")", vbCritical + vbOKOnly, "Hiba!")
            Process.Start(appP & "\" & startExe)
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the list of files to update into tmp. A failure is handled the same way as in
    ''' downloadServerVer: the user is told, the main program is started and the updater ends.
    ''' </summary>
    Public Sub downloadFileList()
        Dim fPath As String = serverPath & "reg_aszisztens/upgrade.xml"

        Try
            delExistFile(appP & "\tmp\upgrade.xml")
            My.Computer.Network.DownloadFile(fPath, appP & "\tmp\upgrade.xml")
            WriteLog("Sikeres volt az upgrade.xml fájl letöltése.")
        Catch err As Exception
            WriteLog("Sikertelen volt az upgrade.xml fájl letöltése. (" & err.Message & ")")
            WriteLog("Hiba! " & err.Message)
            MsgBox("Sikertelen volt az upgrade.xml fájl letöltése. (" & err.Message & ")", vbCritical + vbOKOnly, "Hiba!")
            Process.Start(appP & "\" & startExe)
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Parses the /upgrade/file entries into the parallel arrays, and each entry needs both a name
    ''' and a path child. A missing child makes fItem(...) return Nothing, so InnerText throws and
    ''' the catch ends the program after starting startExe.
    ''' </summary>
    Public Sub loadFileList()
        Dim fNum As Integer
        Dim cou As Integer

        'http://msdn.microsoft.com/en-us/library/system.xml.xmldocument.aspx

        Try
            Dim xmlDok As New XmlDocument
            If My.Computer.FileSystem.FileExists(appP & "\tmp\upgrade.xml") Then
                xmlDok.Load(appP & "\tmp\upgrade.xml")

                Dim fList As XmlNodeList = xmlDok.SelectNodes("/upgrade/file")
                Dim fItem As XmlNode

                fNum = fList.Count
                ' With zero entries, ReDim(-1) produces empty arrays.
                ReDim fileList(fNum - 1)
                ReDim filePathList(fNum - 1)
                cou = 0
                For Each fItem In fList
                    fileList(cou) = fItem("name").InnerText
                    filePathList(cou) = fItem("path").InnerText
                    ' Three checks must all pass. The name must resolve inside tmp, the folder
                    ' inside appP, and the final target inside appP. With appP "C:\A", a path of
                    ' "..\x\" resolves to "C:\x\", which fails the second check and throws.
                    If Not isInsideDir(appP & "\tmp", appP & "\tmp\" & fileList(cou)) _
                        OrElse Not isInsideDir(appP, appP & "\" & filePathList(cou)) _
                        OrElse Not isInsideDir(appP, appP & "\" & filePathList(cou) & fileList(cou)) Then
                        Throw New XmlException("Érvénytelen fájlnév vagy útvonal: '" & filePathList(cou) & fileList(cou) & "'")
                    End If
                    cou += 1
                Next

                WriteLog("Sikeres volt az upgrade.xml fájl feldolgozása.")
                fileProc = True
            Else
                WriteLog("Az 'tmp\upgrade.xml' fájl nem található.")
                fileProc = False
            End If
        Catch err As Exception
            WriteLog("Sikertelen volt az upgrade.xml fájl feldolgozása. (" & err.Message & ")")
            fileProc = False
            MsgBox("Sikertelen volt az upgrade.xml fájl feldolgozása. (" & err.Message & ")", vbCritical + vbOKOnly, "Hiba!")
            Process.Start(appP & "\" & startExe)
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            End
        End Try
    End Sub

    ''' <summary>
    ''' GetFullPath resolves "." and ".." segments before the prefix test. The base gets exactly one
    ''' trailing separator so that "C:\A\tmp2" cannot match base "C:\A\tmp". The Equals branch
    ''' accepts a target that is the base folder itself.
    ''' </summary>
    Private Function isInsideDir(ByVal baseDir As String, ByVal target As String) As Boolean
        Dim sep As Char = System.IO.Path.DirectorySeparatorChar
        Dim basePath As String = System.IO.Path.GetFullPath(baseDir).TrimEnd(sep) & sep
        Dim fullPath As String = System.IO.Path.GetFullPath(target)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) _
            OrElse (fullPath & sep).Equals(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A file that cannot be deleted is fatal here. The program ends without starting startExe, and
    ''' the message asks the user to close running applications.
    ''' </summary>
    Public Sub delExistFile(ByVal fname As String)
        Try
            If My.Computer.FileSystem.FileExists(fname) Then
                WriteLog("Már lézető fájl törlése: " & fname)
                My.Computer.FileSystem.DeleteFile(fname)
            Else
                WriteLog("A fájl nem törölhető mert nem lézető: " & fname)
            End If
        Catch err As Exception
            WriteLog("Hiba! A program a következő fájlt próbálta törölni, azonban ez nem sikerült: " & fname)
            WriteLog("Hiba! " & err.Message)
            MsgBox("A program a következő fájlt próbálta törölni, azonban ez nem sikerült: " & fname & "." & vbCr & "A hiba oka lehet, hogy a fájl használatban van. Zárjon be minden futó alkalmazást és indítsa újra az Lanvaria Kockát!", vbCritical, "Hiba!")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Sets the overall progress bar to one step per file and starts only the first download. Each
    ''' later file is started from client_DownloadCompleted.
    ''' </summary>
    Public Sub downloadFiles()
        Try
            My.Forms.MainFrm.allFile.Minimum = 0
            My.Forms.MainFrm.allFile.Maximum = fileList.Length - 1

            WriteLog("Az összes letöltendő fájl darabszáma: " & fileList.Length.ToString)

            downloadOneFile(actFileIndex)
        Catch err As Exception
            WriteLog("Hiba! Sikertelen volt a következő fájl letöltése: " & fileList(actFileIndex))
            WriteLog("Hiba! " & err.Message)
            MsgBox("Sikertelen volt a(z) '" & fileList(actFileIndex) & "' fájl letöltése.", vbCritical, "Hiba!")
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            Process.Start(appP & "\" & startExe)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Starts one asynchronous download and returns immediately. A new WebClient gets the progress
    ''' and completion handlers, and the completion handler chains the next index. The old tmp copy
    ''' is removed first so that the download writes a fresh file.
    ''' </summary>
    Public Sub downloadOneFile(ByVal index As Integer)
        Try
            WriteLog("A(z) " & (index + 1).ToString & ". fájl letöltése")
            My.Forms.MainFrm.fileInfo.Text = fileList.Length.ToString & "/" & (index + 1).ToString

            delExistFile(appP & "\tmp\" & fileList(index))
            WriteLog("Elkezdődik a(z) " & fileList(index) & " fájl letöltése innen: " & serverPath & "reg_aszisztens/" & fileList(index) & ".")

            Dim client As WebClient = New WebClient()
            AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
            AddHandler client.DownloadFileCompleted, AddressOf client_DownloadCompleted
            client.DownloadFileAsync(New Uri(serverPath & "reg_aszisztens/" & fileList(index)), appP & "\tmp\" & fileList(index))
        Catch err As Exception
            WriteLog("Hiba! Sikertelen volt a következő fájl letöltése: " & fileList(index))
            WriteLog("Hiba! " & err.Message)
            MsgBox("Sikertelen volt a(z) '" & fileList(index) & "' fájl letöltése.", vbCritical, "Hiba!")
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            Process.Start(appP & "\" & startExe)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Installs the downloaded files in list order. Each target folder is created, any existing
    ''' file is backed up as .old, and the new file is copied over. After an exception, cou still
    ''' holds the failing entry's index for the log. Files copied before that point stay installed.
    ''' </summary>
    Public Sub copyFiles()
        Dim cou As Integer
        Try
            For cou = 0 To fileList.Length - 1

                ' mDir and renameOld log their own errors and do not throw, so the CopyFile that
                ' follows still runs and reports any real failure.
                mDir(filePathList(cou))
                renameOld(filePathList(cou), fileList(cou))
                My.Computer.FileSystem.CopyFile(appP & "\tmp\" & fileList(cou), appP & "\" & filePathList(cou) & fileList(cou), True)
                WriteLog("A '" & appP & "\" & filePathList(cou) & fileList(cou) & "' fájl másolása sikeres volt.")
            Next
            fileProc = True
        Catch err As Exception
            WriteLog("Hiba! A program a következő fájlt nem tudta másolni: '" & appP & "\" & filePathList(cou) & fileList(cou))
            WriteLog("Hiba! " & err.Message)
            fileProc = False
        End Try
    End Sub

    Public Sub mDir(ByVal dir As String)
        Try
            If Not My.Computer.FileSystem.DirectoryExists(appP & "\" & dir) Then
                My.Computer.FileSystem.CreateDirectory(appP & "\" & dir)
                WriteLog("A következő mappa létrejött: " & appP & "\" & dir)
            Else
                WriteLog("A mappa létrehozása nem szükséges, mert létezik: " & appP & "\" & dir)
            End If
        Catch err As Exception
            WriteLog("Hiba! A program a következő mappát nem tudta létrehozni: '" & appP & "\" & dir)
            WriteLog("Hiba! " & err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps one backup per file. Any earlier .old is deleted first because RenameFile cannot
    ''' rename onto an existing name. RenameFile takes only the new file name, not a path.
    ''' </summary>
    Public Sub renameOld(ByVal fPath As String, ByVal fname As String)
        Dim oName As String = fname & ".old"

        Try
            delExistFile(appP & "\" & fPath & oName)
            WriteLog("new file name:" & fname)
            WriteLog("old file name:" & oName)
            If My.Computer.FileSystem.FileExists(appP & "\" & fPath & fname) Then
                WriteLog("A fájlról biztonsági mentés készült: '" & appP & "\" & fPath & fname & "' --> '" & appP & "\" & fPath & oName & "'")
                My.Computer.FileSystem.RenameFile(appP & "\" & fPath & fname, oName)
            Else
                WriteLog("A következő fájlt nem található ezért nem készült biztonsági mentés: '" & appP & "\" & fPath & fname & "'")
            End If
        Catch err As Exception
            WriteLog("Hiba:" & err.Message)
            WriteLog("A program nem tudott biztonsági mentést készíteni a következő fájlról: '" & appP & "\" & fPath & fname & "'")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the local version.xml with the server copy. afterDownload calls this only after
    ''' every file has been copied, so a failed copy leaves the local version unchanged.
    ''' </summary>
    Public Sub versionCopy()
        Try
            renameOld("xml\", "version.xml")
            My.Computer.FileSystem.CopyFile(appP & "\tmp\version.xml", appP & "\xml\version.xml", True)
            WriteLog("A 'version.xml' fájl frissítése sikeres volt.")
        Catch err As Exception
            WriteLog("A 'version.xml' fájl frissítése sikertelen volt.")
            WriteLog("Hiba! " & err.Message)
            MsgBox("A 'version.xml' fájl frissítése sikertelen volt.", vbCritical, "Hiba!")
            WriteLog("A '" & startExe & "' futtatása.")
            WriteLog("### Az alkalmazás normál módon bezáródik.")
            Process.Start(appP & "\" & startExe)
            End
        End Try
    End Sub

    Private Sub client_ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Dim bytesIn As Double = e.BytesReceived
        Dim totalBytes As Double = e.TotalBytesToReceive
        ' A server that does not send a length reports TotalBytesToReceive as -1. The guard on the
        ' next line skips the update in that case, so only a computed percentage reaches the bar.
        Dim percentage As Double = bytesIn / totalBytes * 100

        If totalBytes > 0 Then My.Forms.MainFrm.oneFile.Value = CInt(Math.Truncate(percentage))
    End Sub

    ''' <summary>
    ''' On an error or cancel, runProcess starts the main program and ends the process, so the
    ''' chaining below runs only after a successful download.
    ''' </summary>
    Private Sub client_DownloadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            WriteLog("Hiba! Sikertelen volt a következő fájl letöltése: " & fileList(actFileIndex))
            If e.Error IsNot Nothing Then WriteLog("Hiba! " & e.Error.Message)
            MsgBox("Sikertelen volt a(z) '" & fileList(actFileIndex) & "' fájl letöltése.", vbCritical, "Hiba!")
            runProcess()
        End If
        WriteLog("A(z) '" & fileList(actFileIndex) & "' fájl letöltése befejeződött.")

        ' Advances to the next index and starts its download. After the last file it moves on to
        ' installing; for example, with 3 files the indexes 0, 1 and 2 are downloaded before
        ' afterDownload.
        If actFileIndex < fileList.Length - 1 Then
            actFileIndex += 1
            My.Forms.MainFrm.allFile.Value = actFileIndex
            downloadOneFile(actFileIndex)

        Else
            afterDownload()
        End If
    End Sub

    Private Sub afterDownload()
        WriteLog("Minden fájl letöltése sikeres.")

        ' Cleared before copying so that the check below reflects only the copy result. After
        ' loadFileList, fileProc was True.
        fileProc = False
        copyFiles()
        If fileProc = False Then
            MsgBox("A frissítés sajnos sikertelen volt. A program működése ebben az állapotban instabil. A részleteket az update.log fájl tartalmazza. Az ablak bezárása után megnyílik a program mappája, ahol megtalálja az 'update.log' fájlt. Kérjük, juttassa el ezt a fájl az Lanvaria Kidónak! Elnézését kérjük a kellemetlenségért!", vbCritical, "Végzetes hiba történt...")
            WriteLog("A frissítés sajnos sikertelen volt. A program működése ebben az állapotban instabil.")
            ' On a failed install, the app folder is opened in Explorer so the user can find
            ' update.log. The main program is not started.
            Process.Start("explorer", My.Application.Info.DirectoryPath)
            WriteLog("### Az alkalmazás hiba miatt bezáródik.")
            End
        Else
            versionCopy()
            MsgBox("A frissítés sikeresen megtörtént!", vbInformation, "Sikeres frissítés...")
            WriteLog("A frissítés sikeresen megtörtént!")
            runProcess()
        End If
    End Sub

    Public Sub runProcess()
        WriteLog("A '" & startExe & "' futtatása.")
        WriteLog("### Az alkalmazás normál módon bezáródik.")
        Process.Start(appP & "\" & startExe)
        End
    End Sub

End Module
