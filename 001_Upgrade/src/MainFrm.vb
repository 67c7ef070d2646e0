' Runs the startup update check when the form is shown. It reads the executable name from
' xml\data.xml beside the application, then, when a network is available, loads the server path
' and the local and server versions. If the server version is higher and the user agrees, it
' downloads and loads a file list, then downloads the files when fileProc is set; every other path
' calls runProcess. Any exception is shown, logged, and ends the application.
Imports System.Xml
Imports System.Xml.Linq

Public Class MainFrm

    Private Sub MainFrm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            ' getStartExe ends the application itself when the xml folder or data file is missing,
            ' so the steps below run only once startExe has been read.
            startExe = getStartExe()

            dirChk()

            If (My.Computer.Network.IsAvailable) Then
                WriteLog("A gép a hálón van.")

                loadServerPath()
                WriteLog("A szerver útvonal:" & serverPath)

                loadLocalVer()
                WriteLog("A lokális verziószám:" & localVer.ToString)

                downloadServerVer()
                loadServerVer()
                WriteLog("A szerver verziószáma:" & serverVer.ToString)


                ' A server version equal to or lower than the local one counts as no update, and
                ' the else branch calls runProcess.
                If (serverVer > localVer) Then
                    Dim t As Integer = MsgBox("Elérhető a program frissített verziója a szerveren!" & vbCr & "Szeretné elindítani a frissítést?", MsgBoxStyle.YesNo, "Program frissítése elérhető...")
                    If (t = vbYes) Then
                        WriteLog("A frissítést választotta.")
                        Me.Opacity = 100

                        downloadFileList()
                        loadFileList()
                        ' Files are downloaded only when loadFileList leaves fileProc True; this
                        ' branch never calls runProcess.
                        If (fileProc) Then
                            fileProc = False
                            downloadFiles()
                        End If
                    Else
                        WriteLog("A felhasználó nem kérte a frissítést.")
                        runProcess()
                    End If
                Else
                    WriteLog("Nincs friss verzió.")
                    runProcess()
                End If

            Else
                WriteLog("A gép NINCS a hálón.")
                runProcess()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Programhiba...")
            WriteLog("Hiba! " & ex.Message)
            WriteLog("### Az alkalmazás hiba miatt bezáródik.")
            End
        End Try
    End Sub

    Private Sub MainFrm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        WriteLog("### Az alkalmazás elindítva (verzio:" & My.Application.Info.Version.ToString & ")")
        ' This turns off the runtime check that throws when controls are touched from a thread
        ' other than the one that created them.
        CheckForIllegalCrossThreadCalls = False
    End Sub

    Private Function getStartExe() As String
        ' An empty namespace means only an unqualified exeFileName element matches.
        Dim emptyNs As XNamespace = XNamespace.Get("")
        Dim exeFileNameTag As XName = emptyNs.GetName("exeFileName")

        Dim currentPath As String = My.Application.Info.DirectoryPath()
        Dim dataPath As String = "xml"
        Dim dataFileName As String = "data.xml"
        Dim xmlActual As New XmlDocument
        Dim exeName As String

        If (Not My.Computer.FileSystem.DirectoryExists(currentPath & "\" & dataPath)) Then
            MsgBox("Az 'upgarde.exe' program futtatásához szükséges '" & dataPath & "' mappa nem található! A program nem indítható el.", MsgBoxStyle.Critical, "Hiányzó mappa vagy fájl...")
            WriteLog("### Az 'upgarde.exe' program futtatásához szükséges '" & dataPath & "' mappa nem található! A program nem indítható el.")
            WriteLog("### A program kilép.")
            End
        End If
        If (Not My.Computer.FileSystem.FileExists(currentPath & "\" & dataPath & "\" & dataFileName)) Then
            MsgBox("Az 'upgrade.exe' program futtatásához szükséges '" & dataPath & "\" & dataFileName & "' fájl nem található! A program nem indítható el.", MsgBoxStyle.Critical, "Hiányzó mappa vagy fájl...")
            WriteLog("### Az 'upgarde.exe' program futtatásához szükséges '" & dataPath & "' fájl nem található! A program nem indítható el.")
            WriteLog("### A program kilép.")
            End
        End If

        xmlActual.Load(currentPath & "\" & dataPath & "\" & dataFileName)

        ' Elements searches only direct children of the root, and Value gives the first match's
        ' text, or Nothing if none exists. For example,
        ' <data><exeFileName>app.exe</exeFileName></data> yields "app.exe".
        exeName = XElement.Parse(xmlActual.InnerXml).Elements(exeFileNameTag).Value

        WriteLog("Az exe neve: " & exeName)

        Return exeName
    End Function
End Class
