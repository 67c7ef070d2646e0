Imports Microsoft.Win32
Imports System.Xml
Imports System.IO

''' <summary>
''' Main window that lists the installed learning programs recorded in the registry and shows each
''' one's registration status. It also runs the offline registration step that writes licence files
''' from an answer XML. Startup order matters: Load picks the registry view and the update
''' handshake, then Shown calls refreshTable. refreshTable rebuilds the licenc array through
''' searchPrg and enables the registration buttons from that array.
''' </summary>
Public Class MainFrm
    'változó tárolása
    Public runningFirst As Boolean = False
    ''' <summary>
    ''' Result of the last searchPrg call; refreshTable reads it to decide whether the grid and the
    ''' buttons can be filled at all.
    ''' </summary>
    Private prgInstalled As Boolean = False
    ''' <summary>
    ''' Set in MainFrm_Load from IntPtr.Size. searchPrg reads it to choose between the Wow6432Node
    ''' subtree and the plain SOFTWARE subtree.
    ''' </summary>
    Public opSystemIs64 As Boolean = False
    Private userName As String = ""
    Private userPW As String = "" 'a usernév és jelszó
    ''' <summary>
    ''' One element per value under the vendor registry key, rebuilt by each searchPrg call. Its
    ''' order is the order of GetValueNames, which is also the order of the grid rows.
    ''' </summary>
    Public licenc() As prgData 'apCode, programNév, reg-path, regstatus
    Structure prgData
        Public _prgName As String 'a tananyag neve
        Public _prgApCode As String 'az AP kód (a regiszter érték neve)
        ''' <summary>
        ''' Must end with a backslash, because chkRegFiles and getExpireDate append "reg\..."
        ''' directly, e.g. C:\prg\ gives C:\prg\reg\reg.ini.
        ''' </summary>
        Public _prgPath As String 'a program mappája pl. C:\prg\
        ''' <summary>
        ''' Holds one of the strings produced by chkRegFiles. withoutReg and the offline import
        ''' compare against these exact texts, so changing a literal in one place must be mirrored
        ''' in the others.
        ''' </summary>
        Public _prgLicenc As String 'a regisztráció állapota pl. "Regisztrálva"
    End Structure
    ''' <summary>
    ''' Written on each cell click and reapplied by refreshTable, so the user's selection survives a
    ''' table rebuild.
    ''' </summary>
    Public actSelectRowIndex As Integer = 0 'a kiválasztott sor száma
    Public loggedIn As Boolean = False 'a user bejelentkezett
    ''' <summary>
    ''' Number of programs whose status is exactly "Nincs regisztrálva", as counted by withoutReg.
    ''' Zero disables all three registration buttons.
    ''' </summary>
    Public countOfReg As Integer = 0 'a regisztrálható prg-k száma
    ''' <summary>
    ''' Set in MainFrm_Load to &lt;startup folder&gt;\TMP; the offline import writes its error.txt
    ''' and reg_ok.txt reports here.
    ''' </summary>
    Public tmpPath As String = "" 'az alkalmazás mappája
    ''' <summary>
    ''' Filled from the &lt;regTime&gt; node of the decoded answer XML, then passed to
    ''' writeKeyFileOffline for each program registered in the same import.
    ''' </summary>
    Private regTime As String = ""
    ''' <summary>
    ''' Shared by MainFrm_Load, which writes run.dat, and writeKeyFileOffline, which writes reg.key.
    ''' Each use opens and closes it within one method.
    ''' </summary>
    Private fileStream As FileStream
    Private streamWriter As StreamWriter

    ''' <summary>
    ''' Rebuilds licenc from the registry: one entry per value name (the AP code), whose data is the
    ''' program folder. The name comes from findNameOfTask and the status from chkRegFiles. Any
    ''' exception ends the process.
    ''' </summary>
    Private Sub searchPrg()
        Try
            Log("searchPrg()", False)
            Dim regsubKey As String
            Dim blnResult As Boolean
            Dim regKey As RegistryKey = Registry.LocalMachine
            blnResult = False
            Dim regSubkeyNames() As String
            ' The local machine SOFTWARE key is opened read-only, and only its subkey names are
            ' read here.
            Dim softwareKey As RegistryKey = regKey.OpenSubKey("SOFTWARE")
            regSubkeyNames = softwareKey.GetSubKeyNames
            softwareKey.Close()
            For Each regsubKey In regSubkeyNames
                If regsubKey = "Wow6432Node" Then blnResult = True
            Next
            'Ha 64 bites rendszer vizsgálat
            If opSystemIs64 = True Then
                ' The suffix check keeps the title from growing on every refresh, since searchPrg
                ' runs on each refreshTable.
                If Not Me.Text.EndsWith(" - 64bit") Then Me.Text = Me.Text + " - 64bit"
                Log("Az OP rendszer 64 bites.", False)
                ' OpenSubKey returns Nothing when the subkey is absent, which the next If treats
                ' as "no installed program".
                regKey = regKey.OpenSubKey("SOFTWARE" & "\Wow6432Node\BRINORIA")
                'Ha 32 bites rendszer vizsgálat
            Else
                If Not Me.Text.EndsWith(" - 32bit") Then Me.Text = Me.Text + " - 32bit"
                Log("Az OP rendszer 32 bites.", False)
                regKey = regKey.OpenSubKey("SOFTWARE" & "\BRINORIA")
            End If
            ' Leaves licenc from the previous call untouched. refreshTable does not index it in
            ' this case, because prgInstalled is False.
            If regKey Is Nothing Then
                'a program soha nem volt telepítve vagy törölték a regiszterből
                prgInstalled = False
                Log("Nem található telepített program.", False)
                MsgBox("Nem található telepített program!", MsgBoxStyle.Information, "Figyelem!")
                Exit Sub
            Else
                'a program telepítve van
                prgInstalled = True
                ' With zero values the array is not resized, so licenc keeps whatever it held
                ' before, or Nothing on the first run.
                If regKey.ValueCount > 0 Then
                    'hány bejegyzés van
                    Dim recordsCount As Integer = 0
                    ' Sized to exactly ValueCount, e.g. 3 values give indices 0..2, which
                    ' recordsCount fills in enumeration order.
                    ReDim licenc(regKey.ValueCount - 1)
                    Dim name As String
                    Dim apCode As String
                    For Each name In regKey.GetValueNames()
                        apCode = name
                        ' An unknown AP code ends the whole process inside findNameOfTask, so a
                        ' single unrecognised registry value stops the listing.
                        name = findNameOfTask(name)
                        'A prg adatok tárolása
                        licenc(recordsCount)._prgApCode = apCode
                        ' GetValue returns Object; it is converted to String here, so the registry
                        ' value is expected to be a string path.
                        licenc(recordsCount)._prgPath = regKey.GetValue(apCode)
                        licenc(recordsCount)._prgName = name
                        ' The status is computed once per refresh from the files on disk; later
                        ' code reads this cached text instead of checking the disk again.
                        licenc(recordsCount)._prgLicenc = chkRegFiles(licenc(recordsCount)._prgPath, licenc(recordsCount)._prgApCode)
                        recordsCount += 1  'felkészülés a következő bejegyzésre
                    Next
                Else
                    'ha nincs előírt alprogram
                End If
                regKey.Close()
            End If
        Catch ex As Exception
            Log("### HIBA: " & ex.Message, False)
            MsgBox("Hiba történt! " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Hiba!")
            Log("A program hiba után kilép.", False)
            End
        End Try
    End Sub

    Private Sub MainFrm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Log("### A program bezáródik.", False)
    End Sub

    Private Sub MainFrm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Log("### A felhasználó bezárta a programot.", False)
    End Sub

    ''' <summary>
    ''' The table is filled on Shown rather than Load, so the window title and button states set in
    ''' Load are already in place when searchPrg adds its bitness suffix.
    ''' </summary>
    Private Sub MainFrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        refreshTable()
    End Sub

    ''' <summary>
    ''' Maps a six-digit AP code to its course title through a dictionary rebuilt on every call. No
    ''' return type is declared, so the result is an Object holding the title string. An unknown
    ''' code or any exception ends the process, so callers never receive an empty name.
    ''' </summary>
    Public Function findNameOfTask(ByVal taskID As String)
        Try
            Log("findNameOfTask()", False)
            Dim returnName As String = ""
            Dim objDictionary As New Dictionary(Of String, String)
            objDictionary.Add("010191", "Az én ábécém")
            objDictionary.Add("010192", "Első olvasókönyvem")
            objDictionary.Add("010291", "Gyöngybetűk")
            objDictionary.Add("010891", "Az én matematikám 1.")
            objDictionary.Add("010991", "A mi világunk 1.")
            objDictionary.Add("012091", "Első daloskönyvem")
            objDictionary.Add("012491", "My First English Book")
            objDictionary.Add("012591", "Wir lernen Deutsch 1.")
            objDictionary.Add("020191", "Hétszínvarázs olvasókönyv 2.")
            objDictionary.Add("020391", "Nyelvtan és helyesírás 2.")
            objDictionary.Add("020891", "Az én matematikám 2.")
            objDictionary.Add("020991", "A mi világunk 2.")
            objDictionary.Add("022091", "Második daloskönyvem")
            objDictionary.Add("022491", "My English Book Class 2")
            objDictionary.Add("022591", "Wir lernen Deutsch 2.")
            objDictionary.Add("030191", "Hétszínvirág olvasókönyv 3.")
            objDictionary.Add("030391", "Nyelvtan és helyesírás 3.")
            objDictionary.Add("030891", "Harmadik matematikakönyvem")
            objDictionary.Add("030991", "A mi világunk 3.")
            objDictionary.Add("032091", "Harmadik daloskönyvem")
            objDictionary.Add("032491", "My English Book Class 3")
            objDictionary.Add("032591", "Wir lernen Deutsch 3")
            objDictionary.Add("040191", "Hétszínvilág olvasókönyv 4.")
            objDictionary.Add("040391", "Nyelvtan és helyesírás 4")
            objDictionary.Add("040891", "Negyedik matematikakönyvem ")
            objDictionary.Add("040991", "A mi világunk 4.")
            objDictionary.Add("042091", "Negyedik daloskönyvem")
            objDictionary.Add("042491", "My English Book Class 4")
            objDictionary.Add("042591", "Wir lernen Deutsch 4.")
            objDictionary.Add("050391", "Nyelvtan és helyesírás 5.")
            objDictionary.Add("050591", "Irodalom 5.")
            objDictionary.Add("050592", "Szövegértést fejlesztő gyakorlatok 5.")
            objDictionary.Add("050891", "Matematika 5.")
            objDictionary.Add("051091", "Természetismeret 5. - Biológia")
            objDictionary.Add("051092", "Természetismeret 5.- Földrajz")
            objDictionary.Add("051691", "Történelem 5.")
            objDictionary.Add("052091", "Ötödik daloskönyvem")
            objDictionary.Add("052491", "My English Book Class 5")
            objDictionary.Add("052591", "Wir lernen Deutsch 5.")
            objDictionary.Add("060391", "Nyelvtan és helyesírás 6.")
            objDictionary.Add("060591", "Irodalom  6.")
            objDictionary.Add("060592", "Szövegértést fejlesztő gyakorlatok 6.")
            objDictionary.Add("060891", "Matematika 6.")
            objDictionary.Add("061091", "Természetismeret 6. - Hazai tájak életközösségei")
            objDictionary.Add("061092", "Természetismeret 6. - Földrajz")
            objDictionary.Add("061691", "Történelem 6.")
            objDictionary.Add("062091", "Hatodik daloskönyvem")
            objDictionary.Add("062491", "My English Book Class 6")
            objDictionary.Add("062591", "Wir lernen Deutsch 6 interaktív tananyag tanároknak")
            objDictionary.Add("070391", "Nyelvtan és helyesírás 7.")
            objDictionary.Add("070591", "Irodalom 7.")
            objDictionary.Add("070592", "Szövegértést fejlesztő gyakorlatok 7.")
            objDictionary.Add("071191", "Biológia 7.")
            objDictionary.Add("071391", "Földrajz 7.")
            objDictionary.Add("071491", "Fizika 7.")
            objDictionary.Add("071591", "Kémia 7.")
            objDictionary.Add("071691", "Történelem 7.")
            objDictionary.Add("072091", "Hetedik daloskönyvem")
            objDictionary.Add("072491", "My English Book Class 7")
            objDictionary.Add("072591", "Wir lernen Deutsch 7.")
            objDictionary.Add("080591", "Irodalom 8.")
            objDictionary.Add("080592", "Szövegértést fejlesztő gyakorlatok 8.")
            objDictionary.Add("081191", "Biológia 8.")
            objDictionary.Add("081391", "Földrajz 8.")
            objDictionary.Add("081491", "Fizika 8.")
            objDictionary.Add("081591", "Kémia 8.")
            objDictionary.Add("081691", "Történelem 8.")
            objDictionary.Add("082091", "Nyolcadik daloskönyvem")
            objDictionary.Add("082491", "My English Book Class 8")
            objDictionary.Add("082591", "Wir lernen Deutsch 8.")
            objDictionary.Add("101191", "Biológia 10.")
            objDictionary.Add("010193", "Szövegértést fejlesztő gyakorlatok 1.")
            objDictionary.Add("020193", "Szövegértést fejlesztő gyakorlatok 2.")
            objDictionary.Add("030193", "Szövegértést fejlesztő gyakorlatok 3.")
            objDictionary.Add("040193", "Szövegértést fejlesztő gyakorlatok 4.")
            objDictionary.Add("010892", "Matematika 1.")
            objDictionary.Add("070891", "Matematika 7.")
            objDictionary.Add("080891", "Matematika 8.")
            objDictionary.Add("080391", "Nyelvtan és helyesírás 8.")
            'teszt adat
            objDictionary.Add("000000", "TESZT ADAT (fejlesztői mód)")
            ' ContainsKey is exact and case-sensitive on the whole string, so "10191" without the
            ' leading zero is not found.
            If objDictionary.ContainsKey(taskID) Then
                returnName = objDictionary.Item(taskID)
            Else
                'ismeretlen AP kód
                Log("HIBA! Ismeretlen AP kód! A program nem tudta azonosítani az AP kódot! (AP-" & taskID & ")", False)
                MsgBox("Hiba! Ismeretlen AP kód! A program nem tudta azonosítani az AP kódot!", MsgBoxStyle.Critical, "Programhiba!")
                Log("A program hiba után kilép.", False)
                End
            End If
            Return returnName
        Catch ex As Exception
            Log("### HIBA: " & ex.Message, False)
            MsgBox("Hiba! " & ex.Message, MsgBoxStyle.Critical, "Hiba!")
            Log("A program hiba után kilép.", False)
            End
        End Try
    End Function

    ''' <summary>
    ''' Clears the grid, re-reads the registry through searchPrg, and adds one row per licenc entry
    ''' as name, AP code and status. It then reselects the stored row and sets the three buttons.
    ''' The online button and the two offline buttons are never enabled together.
    ''' </summary>
    Public Sub refreshTable()
        Log("refreshTable()", False)
        PrgList.Rows.Clear()
        searchPrg()
        ' When nothing is installed the grid stays empty, and all registration buttons are
        ' disabled.
        If prgInstalled = False Then
            RegBtn.Enabled = False
            offlineRegBtn.Enabled = False
            offlineRegBtn2.Enabled = False
        Else
            For prgCount = 0 To licenc.Length - 1
                Dim regExpireDate As String = getExpireDate(licenc(prgCount)._prgPath)
                Dim extenstion As String = ""
                ' The expiry suffix is shown only for fully registered programs whose reg.key
                ' yielded a date, e.g. status "Regisztrálva" plus a date gives "Regisztrálva
                ' (<date>-ig)".
                If regExpireDate <> "" And licenc(prgCount)._prgLicenc = "Regisztrálva" Then
                    extenstion = " (" & regExpireDate & "-ig)"
                Else
                End If
                ' The column order here (0 name, 1 AP code, 2 status) is the order
                ' PrgList_CellMouseDoubleClick reads back by index.
                Dim row() As String = {licenc(prgCount)._prgName, licenc(prgCount)._prgApCode, licenc(prgCount)._prgLicenc & extenstion}
                PrgList.Rows.Add(row)
            Next
            PrgList.ClearSelection() 'minden kijelölés törlése
            ' actSelectRowIndex is the row index from the last click, so it is only meaningful
            ' while the row count stays the same between refreshes.
            PrgList.Rows(actSelectRowIndex).Selected = True 'a kiválasztott sor kijelölése
            countOfReg = withoutReg()
            If countOfReg = 0 Then
                RegBtn.Enabled = False
                offlineRegBtn.Enabled = False
                offlineRegBtn2.Enabled = False
            Else
                ' Connectivity decides which path is offered: with a server connection only online
                ' registration is enabled; without one only the two offline buttons are.
                Dim onlineChk As Boolean = OnlineReg.chkConnectWithServer
                If onlineChk = False Then
                    'nincs kapcsolat 
                    RegBtn.Enabled = False
                    offlineRegBtn.Enabled = True
                    offlineRegBtn2.Enabled = True
                Else 'van kapcsolat 
                    RegBtn.Enabled = True
                    offlineRegBtn.Enabled = False
                    offlineRegBtn2.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Classifies a program folder by its three files under reg\. All three present gives
    ''' "Regisztrálva". A missing folder gives "Hiányzó mappa". None present gives "Nincs
    ''' regisztrálva". Any other mix, e.g. reg.ini and reg.key present but reg.dat missing, gives
    ''' "Sérült regisztráció".
    ''' </summary>
    Private Function chkRegFiles(ByVal prgPath As String, ByVal apCode As String) As String
        Log("chkRegFiles()", False)
        Dim result As String = "Nincs regisztrálva" 'alapértelmezett lista eleme
        'Ha mindhárom regiszer fájl létezik
        If My.Computer.FileSystem.FileExists(prgPath + "reg\reg.ini") And My.Computer.FileSystem.FileExists(prgPath + "reg\reg.key") And My.Computer.FileSystem.FileExists(prgPath + "reg\reg.dat") Then
            result = "Regisztrálva"
        ElseIf My.Computer.FileSystem.DirectoryExists(prgPath) = False Then
            result = "Hiányzó mappa"
        ElseIf My.Computer.FileSystem.FileExists(prgPath + "reg\reg.ini") = False And My.Computer.FileSystem.FileExists(prgPath + "reg\reg.key") = False And My.Computer.FileSystem.FileExists(prgPath + "reg\reg.dat") = False Then
            result = "Nincs regisztrálva"
        Else
            result = "Sérült regisztráció"
        End If
        Return result
    End Function

    ''' <summary>
    ''' CurrentRow reflects the clicked row here, so its index is stored for refreshTable to
    ''' reselect.
    ''' </summary>
    Private Sub PrgList_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrgList.CellMouseClick 'kiválasztott sor indexének tárolása
        actSelectRowIndex = PrgList.CurrentRow.Index
    End Sub

    Private Sub PrgList_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrgList.CellMouseDoubleClick
        ' RowIndex is -1 for a column header double-click, which is ignored.
        If e.RowIndex >= 0 Then
            'A registry lista kiküldése a smallForm-ra
            SmallForm.Visible = True
            SmallForm.apCodeLabel.Text = PrgList.Item(1, e.RowIndex).Value.ToString
            SmallForm.materialLabel.Text = PrgList.Item(0, e.RowIndex).Value.ToString
            SmallForm.licencLabel.Text = PrgList.Item(2, e.RowIndex).Value.ToString
            ' The status cell may carry an expiry suffix. Only the bare "Nincs regisztrálva" text
            ' disables the delete button; every other status, including damaged or missing-folder
            ' ones, enables it.
            If SmallForm.licencLabel.Text = "Nincs regisztrálva" Then
                SmallForm.RegDelBtn.Enabled = False
            Else
                SmallForm.RegDelBtn.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear search of licenc for the AP code, returning the first matching folder. No match ends
    ''' the process, so callers only ever get a path back.
    ''' </summary>
    Public Function getRegPathFromAp(ByVal apCode As String) As String
        Log("getRegPathFromAp()", False)
        For prgCount = 0 To licenc.Length - 1
            If licenc(prgCount)._prgApCode = apCode Then
                Return licenc(prgCount)._prgPath
            End If
        Next
        'ha nem AP kódot azonosít be
        MsgBox("### HIBA Az AP kód nem azonosítható (AP" & apCode & ") Hely: getRegPathFromAp()", MsgBoxStyle.Critical, "Programhiba!")
        Log("Hiba! Az AP kód nem azonosítható (AP" & apCode & ") Hely: getRegPathFromAp()", False)
        Log("A program hiba után kilép.", False)
        End
    End Function

    ''' <summary>
    ''' Returns the expiry date as "yyyy.mm.dd" read from the first line of &lt;path&gt;reg\reg.key.
    ''' It returns an empty string when that file is absent or reading fails, and refreshTable then
    ''' shows no date suffix.
    ''' </summary>
    Public Function getExpireDate(ByVal pathOfRegKey As String) As String
        Try
            Log("getExpireDate()", False)
            Dim returnData As String = ""
            Dim strPath As String 'az útvonal
            Dim strDate As String 'a dátum szöveg
            Dim regEvent As String
            Dim year As String
            Dim month As String
            Dim day As String
            strPath = pathOfRegKey + "reg\"
            If My.Computer.FileSystem.FileExists(strPath + "reg.key") Then
                Dim regKey As String = ""
                ' Only the first line is read; the Using block closes the file before the text is
                ' parsed.
                Using reader As StreamReader = New StreamReader(strPath + "reg.key")
                    regEvent = reader.ReadLine()
                    Console.WriteLine(regEvent)
                End Using
                Log("A '" & strPath + "reg.key' beolvasva sikeresen.", False)
                regKey = regEvent
                ' Takes the three characters starting at position 13 (1-based Mid) and converts
                ' them with regChkMod.stringToDate. "20" is then prefixed, so a returned "yymmdd"
                ' becomes "20yymmdd".
                strDate = "20" + regChkMod.stringToDate(Mid(regEvent, 13, 3))
                ' Fixed slices of the eight-character string: chars 1-4 are the year, 5-6 the
                ' month and 7-8 the day, e.g. "20yymmdd" gives "20yy.mm.dd".
                year = Mid(strDate, 1, 4)
                month = Mid(strDate, 5, 2)
                day = Mid(strDate, 7, 2)
                returnData = year + "." + month + "." + day
            Else
            End If
            Return returnData
        Catch ex As Exception
            MsgBox("Hiba történt a regisztrációs fájl elérése közben! " + ex.Message, MsgBoxStyle.Critical, "Hiba!")
            Log("### Hiba történt a regisztrációs fájl elérése közben! " + ex.Message, False)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Clears any stored credentials before opening the login form, so a new online registration
    ''' never reuses a previous user name or password.
    ''' </summary>
    Private Sub RegBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegBtn.Click
        userName = ""
        userPW = ""
        MsgBox("A programok regisztrációjához kérjük adja meg az Lanvaria Tudsátár oldalon használt felhasználó nevét és jelszavát!", MsgBoxStyle.Information, "Azonosításhoz szükséges adatok megadása...")
        LoginForm1.Visible = True
    End Sub

    ''' <summary>
    ''' Runs before the form is shown. It sets up key handling and records the process bitness, then
    ''' performs the update handshake through run.dat and prepares the TMP folder. Finally it sets
    ''' the title and the button states from the server check.
    ''' </summary>
    Private Sub MainFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'billentyűparancs figyelése
        Me.KeyPreview = True
        AddHandler Me.KeyUp, New KeyEventHandler(AddressOf KeyUpHandler)
        Log("### A RegAszisztens program elindítva (" & My.Application.Info.Version.ToString & ")", False)
        'OP rendszer ellenörzés
        If IntPtr.Size = 8 Then
            Me.opSystemIs64 = True
            Log("### A rendszer 64 bites.", False)
        ElseIf IntPtr.Size = 4 Then
            Me.opSystemIs64 = False
            Log("### A rendszer 32 bites.", False)
        End If
        'Ha nem létezik az XML mappa, akkor hibajelzés
        If My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\xml") = False Then
            MsgBox("A program nem találta az 'xml' mappát, ezért az update szolgáltatás nem fog futni!", MsgBoxStyle.Critical, "Hiányzó fájl...")
        End If
        'Ha nem létezik az upgrade.exe, akkor hibajelzés. Egyébként a run.dat fájl ellenőrzése
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\upgrade.exe") = False Then
            MsgBox("A program nem találta az 'upgrade.exe' fájlt, ezért az update szolgáltatás nem fog futni!", MsgBoxStyle.Critical, "Hiányzó fájl...")
        ElseIf My.Computer.FileSystem.FileExists(Application.StartupPath & "\run.dat") = False Then
            ' Must be set before Me.Close so that FormClosing does not ask for confirmation during
            ' this forced exit.
            runningFirst = True
            fileStream = New FileStream(Application.StartupPath & "\run.dat", FileMode.Create, FileAccess.Write)
            streamWriter = New StreamWriter(fileStream)
            streamWriter.WriteLine("!#kjhkJk565S2dSjh")
            streamWriter.Close()
            fileStream.Close()
            Log("### A 'run.dat' fájl kiírva.", False)
            Process.Start(Application.StartupPath & "\upgrade.exe")
            Me.Close()
            Log("### A program kilép.", False)
            End
        Else
            My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\run.dat")
            Log("### A 'run.dat' fájl törölve.", False)
        End If
        tmpPath = Application.StartupPath & "\TMP"
        ' Created here so the offline import can later write its report files into it without
        ' checking the folder.
        If My.Computer.FileSystem.DirectoryExists(tmpPath) = False Then
            My.Computer.FileSystem.CreateDirectory(tmpPath)
            Log("A " & tmpPath & " mappa létrehozva.", False)
        Else
            Log("A " & tmpPath & " mappa már létezik.", False)
        End If
        Me.Text = "Lanvaria Kiadó - regisztrációs aszisztens (" & My.Application.Info.Version.ToString & ")"
        'Online regisztráció gomb állapotának beállítása
        Dim onlineChk As Boolean = OnlineReg.chkConnectWithServer
        If onlineChk = False Then
            'nincs kapcsolat 
            RegBtn.Enabled = False
            offlineRegBtn.Enabled = True
            offlineRegBtn2.Enabled = True
        Else 'van kapcsolat 
            RegBtn.Enabled = True
            offlineRegBtn.Enabled = False
            offlineRegBtn2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts only entries whose status is exactly "Nincs regisztrálva", e.g. statuses
    ''' Regisztrálva, Nincs regisztrálva and Sérült regisztráció give 1. licenc must already be
    ''' filled by searchPrg.
    ''' </summary>
    Private Function withoutReg() As Integer
        Log("withoutReg()", False)
        Dim withoutCount As Integer = 0
        For prgCount = 0 To licenc.Length - 1
            If licenc(prgCount)._prgLicenc = "Nincs regisztrálva" Then withoutCount += 1
        Next
        Log("Nem regisztrált programok száma: " & withoutCount.ToString & " db", False)
        Return withoutCount
    End Function

    Private Sub offlineRegBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offlineRegBtn.Click
        Log("Az offline reg. indítása gombra kattintott.", False)
        ' Disabling this form keeps it from taking input while offlineRegForm is visible.
        Me.Enabled = False
        offlineRegForm.Visible = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation on normal closes; answering No cancels the close. During the update
    ''' handshake runningFirst is True, so the form closes without a prompt.
    ''' </summary>
    Private Sub MainFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If runningFirst = False Then
            Dim answer As MsgBoxResult = MsgBox("Valóban bezárja a programot?", MsgBoxStyle.YesNo, "Kilépés...")
            If answer = MsgBoxResult.No Then
                e.Cancel = True
            End If
            Log("A user bezárta a programot.", False)
        End If
    End Sub

    ''' <summary>
    ''' Completes offline registration from an answer XML. It loads the file and checks for the root
    ''' node, then decodes the root's text with asciiCode.setToText and reparses it. The reqCode
    ''' inside must equal the content of req.ini. Each &lt;prgReg&gt; without an error message then
    ''' gets its licence files written if the program is still unregistered, and a report file is
    ''' saved.
    ''' </summary>
    Private Sub offlineRegBtn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offlineRegBtn2.Click
        Log("Az offline. reg. befejezése gombra kattintott.", False)
        Dim XmlContent As String = ""
        Dim xmlXpath As Object
        Dim openFileDlg As New OpenFileDialog
        Dim reqCode As String = ""
        Dim reqCodeVal As String = ""
        Dim xmlNodeName As String = ""
        Dim errReport As String = ""
        Dim okReport As String = ""
        Dim doc As New XmlDocument
        ' With no resolver, external DTDs and entities referenced by the chosen file are not
        ' fetched while loading.
        doc.XmlResolver = Nothing
        ' The form stays disabled for the whole import. Both the Finally block and the cancel path
        ' at the end re-enable it.
        Me.Enabled = False
        MsgBox("Ebben a menüpontban véglegesítheti az OFFLINE regisztrációt, ehhez szüksége lesz az Ön e-mail címére válaszlevélben elküldött 'reg_data.xml' fájlra. Az 'OK' gomb lenyomása utána jelölje ki a fájlt és kattintson a megnyitás gombra. Ezzel befejeződik a programok OFFLINE regisztrációja.", MsgBoxStyle.Information, "Regisztráció befejezése...")
        'OpenFileDialog beállításai
        With openFileDlg
            .DefaultExt = "xml"
            .FileName = "reg_data.xml"
            .Filter = "XML|*.xml"
            .FilterIndex = 1
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Title = "Lanvaria OFFLINE regisztráció"
        End With
        If openFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' OpenFileDialog.FileName is a full path; Path.Combine returns its second argument
                ' unchanged when that argument is rooted, so the selected file itself is loaded.
                Dim fileNamePath As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, openFileDlg.FileName)
                Log("A kiválasztott XML: " & fileNamePath, False)
                doc.Load(fileNamePath)
                Log("Az XML betöltődött.", False)
                'Ellenörzi, hogy tartalmazza-e a <regAndData> teg-et
                xmlXpath = doc.SelectSingleNode("regAnsData")
                If IsNothing(xmlXpath) Then
                    Log("Hiba! Nem található <regAndData> teg. Sérült vagy nem megfeleő az XML szerkezete.", False)
                    MsgBox("A megadott fájl tartalma nem megfelelő vagy sérült!", MsgBoxStyle.Critical, "Hibás fájl...")
                Else
                    Log("Található <regAndData> teg.", False)
                    ' The whole outer document's text content is decoded into a new XML string,
                    ' which then replaces the loaded document, so all later queries run against
                    ' the decoded regDataAnswer tree.
                    XmlContent = asciiCode.setToText(doc.InnerText)
                    Log("Dekódoltuk az XML tartalmát.", False)
                    'Az XML beolvasása dekódolás utáyn
                    doc.LoadXml(XmlContent)
                    'Ellenörzi, hogy tartalmazza-e a <reqCode> teg-et
                    xmlXpath = doc.SelectSingleNode("regDataAnswer/reqCode")
                    If IsNothing(xmlXpath) Then
                        Log("Hiba! Nem található <reqCode> teg.  Sérült vagy nem megfeleő az XML szerkezete.", False)
                        MsgBox("A megadott fájl tartalma nem megfelelő vagy sérült!", MsgBoxStyle.Critical, "Hibás fájl...")
                    Else
                        Log("Található <reqCode>", False)
                        reqCode = xmlXpath.InnerText
                        ' req.ini holds the request code of the last started request. An answer is
                        ' accepted only when its reqCode matches that content exactly.
                        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\req.ini") Then
                            reqCodeVal = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\req.ini")
                            Log("A 'req.ini' fájl beolvasva.", False)
                            If reqCode <> reqCodeVal Then
                                Log("Hiba! A beolvasott 'reg_data.xml' fájl nem a legutolsó elindított kérésre érkezett válasz!", False)
                                MsgBox("Hiba! A beolvasott 'reg_data.xml' fájl nem a legutolsó elindított kérésre érkezett válasz! Sajnos így nem dolgozható fel! Indítson új regisztrációt!", MsgBoxStyle.Critical, "Sikertelen feldolgozás...")
                                My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\req.ini")
                                ' Exit Sub inside Try still runs the Finally block, so the form is
                                ' re-enabled, the table refreshed, and req.ini deletion checked
                                ' there.
                                Exit Sub
                            End If
                        Else
                            Log("Nincs req.ini. Még nem kezdeményeztek regisztrációt. Válassza a regisztráció indítása menüpontot!", False)
                            MsgBox("Még nem kezdeményeztek regisztrációt. Válassza a regisztráció indítása menüpontot!", MsgBoxStyle.Critical, "Hiba!")
                            Exit Sub
                        End If
                        '<errorMessage> értének beolvasása
                        xmlXpath = doc.SelectSingleNode("regDataAnswer/errorMessage")
                        If IsNothing(xmlXpath) Then
                            Log("Hiba! Nem olvasható be a <errorMessage> teg", False)
                            MsgBox("A megadott fájl tartalma nem megfelelő vagy sérült!", MsgBoxStyle.Critical, "Hibás fájl...")
                        Else
                            Dim errMsgText As String = doc.SelectSingleNode("regDataAnswer/errorMessage").InnerText
                            ' A non-empty top-level errorMessage means the server rejected the
                            ' whole request: only the message is shown, and no program is
                            ' registered.
                            If errMsgText <> "" Then
                                Log("Az <errorMessage>=" + errMsgText, False)
                                MsgBox(errMsgText, MsgBoxStyle.Critical, "Sikertelen regisztráció...")
                            Else
                                '<regTime> értének beolvasása
                                Log("Az <errorMessage> üres", False)
                                ' SelectNodes returns a node list rather than Nothing when nothing
                                ' matches; the actual value is read with SelectSingleNode on the
                                ' next line.
                                xmlXpath = doc.SelectNodes("regDataAnswer/regTime")
                                If IsNothing(xmlXpath) Then
                                    Log("Hiba! Nem olvasható be a <regTime> teg.", False)
                                    MsgBox("A megadott fájl tartalma nem megfelelő vagy sérült!", MsgBoxStyle.Critical, "Hibás fájl...")
                                Else
                                    Log("A regTime beolvasva.", False)
                                    regTime = doc.SelectSingleNode("regDataAnswer/regTime").InnerText
                                    'Programok regisztálásának lekérdezése
                                    'Az összes <prgReg> teg vizsálata
                                    xmlXpath = doc.SelectNodes("regDataAnswer/prgReg")
                                    If IsNothing(xmlXpath) Then
                                        Log("Hiba! Nem olvasható be a <prgReg> teg.", False)
                                        MsgBox("A megadott fájl tartalma nem megfelelő vagy sérült!", MsgBoxStyle.Critical, "Hibás fájl...")
                                    Else
                                        ' Each <prgReg> is expected to contain <errMsg> and <data>
                                        ' child nodes. If one is absent, InnerText on Nothing
                                        ' throws, and the outer Catch reports a file error for the
                                        ' whole import.
                                        For Each regItem As XmlNode In doc.SelectNodes("regDataAnswer/prgReg")
                                            Dim errMsgText2 = regItem.SelectSingleNode("errMsg").InnerText
                                            xmlNodeName = regItem.SelectSingleNode("data").InnerText
                                            Log("Az aktuális AP kód: " + xmlNodeName, False)
                                            ' A per-program error message is collected into the
                                            ' error report, and that program is skipped.
                                            If errMsgText2 <> "" Then
                                                errReport += errMsgText2 + vbNewLine
                                            Else
                                                For prgCount = 0 To licenc.Length - 1 'a programok vizsgálata
                                                    If licenc(prgCount)._prgApCode = xmlNodeName Then
                                                        ' The status checked is the one cached by the last
                                                        ' refreshTable, so only programs shown as
                                                        ' unregistered get files. Already-registered ones
                                                        ' are reported as errors instead.
                                                        If licenc(prgCount)._prgLicenc = "Nincs regisztrálva" Then ' a regisztrálatlan programoknak kiirja a regisztrációs fájlokat
                                                            ' Order matters: writeKeyFileOffline sets
                                                            ' OnlineReg.strEncKey before writeKeyDat and
                                                            ' writeRegIni are called for the same AP code.
                                                            writeKeyFileOffline(regTime, xmlNodeName)
                                                            OnlineReg.writeKeyDat(xmlNodeName)
                                                            OnlineReg.writeRegIni(xmlNodeName)
                                                            okReport = okReport + "Sikeres regisztráció: AP-" + xmlNodeName + " " + findNameOfTask(xmlNodeName) + vbNewLine
                                                            Log("Sikeres regisztráció.", False)
                                                        Else
                                                            Log("Sikertelen regisztráció.", False)
                                                            errReport = errReport + "Hiba! A program regisztrálása nem sikerült, mert már regisztrált: AP-" + xmlNodeName + " " + findNameOfTask(xmlNodeName) + vbNewLine
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    'Az MainForm elemeinek újraírása 
                                    refreshTable()
                                    If errReport <> "" Then 'ha van hiba
                                        ' Any error makes the report go to error.txt, with the
                                        ' errors first and the successes after, e.g. one failure
                                        ' and two successes give one error line, a blank line,
                                        ' then two success lines.
                                        My.Computer.FileSystem.WriteAllText(tmpPath & "\error.txt", errReport & vbNewLine & okReport, False)
                                        Log("A " & tmpPath & "\error.txt fájl mentve. Tartalma: " & errReport & vbNewLine & okReport, False)
                                        Dim errMsgResult As Integer = MsgBox("A regisztráció hibákkal ért véget. Szeretné megtekinteni a jelenést?", MsgBoxStyle.YesNo, "Figyelem!")
                                        If errMsgResult = MsgBoxResult.Yes Then
                                            Log("A user megtekinti a hibajelentést.", False)
                                            Process.Start("explorer.exe", tmpPath & "\error.txt")
                                        End If
                                    Else
                                        'ha nincsen hiba 
                                        My.Computer.FileSystem.WriteAllText(tmpPath & "\reg_ok.txt", okReport, False)
                                        Log("A " & tmpPath & "\reg_ok.txt fájl mentve. Tartalma: " & okReport, False)
                                        Dim errMsgResult As Integer = MsgBox("A regisztráció sikeresen befejeződött. Szeretné megtekinteni a jelenést?", MsgBoxStyle.YesNo, "Figyelem!")
                                        If errMsgResult = MsgBoxResult.Yes Then
                                            Log("A user megtekinti a jelentést.", False)
                                            Process.Start("explorer.exe", tmpPath & "\reg_ok.txt")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Log("### HIBA Hiba történt a fájl megnyitása közben! (" & ex.Message & ")", False)
                MsgBox("Hiba történt a fájl megnyitása közben! (" & ex.Message & ")", MsgBoxStyle.Critical, "Sikertelen olvasás!")
            Finally
                ' Runs on success, on failure and on Exit Sub: it re-enables the form, refreshes
                ' the table and removes req.ini, so one request code can be used by only one
                ' import attempt.
                openFileDlg.Dispose()
                openFileDlg = Nothing
                Me.Enabled = True
                refreshTable()
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\req.ini") Then
                    My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\req.ini")
                    Log("A " & Application.StartupPath & "\req.ini fájl törölve.", False)
                End If
            End Try
            ' Skips the cancel handling below, which applies only when the dialog was not
            ' confirmed.
            Exit Sub
        End If
        Log("A user mégsem választott XML-t beolvasásra.", False)
        Me.Enabled = True
    End Sub

    'Az offline regisztrációs fáj kiírása
    Private Sub writeKeyFileOffline(ByVal regTime As String, ByVal prg As String)
        Try
            Log("writeKeyFileOffline()", False)
            Dim strPath As String 'az útvonal
            Dim strDrive As String 'a meghajtó
            ' The first six characters of regTime are split into three two-character pairs, e.g.
            ' "abcdef" gives "ab", "cd", "ef", which are passed in that order to
            ' OnlineReg.dateToString.
            Dim strDate As String = OnlineReg.dateToString(Mid(regTime, 1, 2), Mid(regTime, 3, 2), Mid(regTime, 5, 2))
            Dim strDateAscii As String = regChkMod.getAsciiSum(strDate)
            ' getRegPathFromAp ends the process if the AP code is not in licenc, so strPath is
            ' always a licenc path here.
            strPath = getRegPathFromAp(prg)
            'Ha a program mappája nem létezik akkor kilép
            If My.Computer.FileSystem.DirectoryExists(strPath) = False Then
                Log("### HIBA! A program telepítési útvonala nem található a reg bejegyzés alapján (" & strPath & ")", False)
                ' When the folder is missing, no reg.key is written and OnlineReg.strEncKey keeps
                ' its previous value.
                Exit Sub
            Else 'Ha van bejegyzés, akkor a 'reg.key' léterjöttének vizsgálata
            End If
            ' The drive letter is the first character of the path, e.g. C:\prg\ gives "C", which
            ' selects the disk whose id is encoded.
            strDrive = Mid(strPath, 1, 1)
            ' Stored on OnlineReg rather than locally, so later OnlineReg calls in the same import
            ' can use the key computed for this program's drive.
            OnlineReg.strEncKey = regChkMod.keyEncode(OnlineReg.getHddId(strDrive))
            If My.Computer.FileSystem.FileExists(strPath + "\reg\reg.key") Then
                My.Computer.FileSystem.DeleteFile(strPath + "\reg\reg.key")
                Log("Törölve: " + strPath + "\reg\reg.key", False)
            End If
            ' FileMode.Create writes the file from scratch; the reg\ subfolder must already exist,
            ' or the constructor throws and the Catch ends the program.
            fileStream = New FileStream(strPath + "\reg\reg.key", FileMode.Create, FileAccess.Write)
            streamWriter = New StreamWriter(fileStream)
            streamWriter.WriteLine(OnlineReg.strEncKey + "-" + strDate + "-" + strDateAscii)
            streamWriter.Close()
            fileStream.Close()
            Log("Kiírva: " + strPath + "\reg\reg.key", False)
        Catch ex As Exception
            Log("### HIBA Hiba történt! (Kód:015) " + ex.Message, False)
            MsgBox("Hiba történt! (Kód:015) " + ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            Me.Close()
            Log("A program hiba után kilép.", False)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Handles KeyUp for the whole form, since KeyPreview was set in MainFrm_Load. F10 opens the
    ''' application folder in Explorer, and all other keys do nothing here.
    ''' </summary>
    Private Sub KeyUpHandler(ByVal o As Object, ByVal e As KeyEventArgs)
        ' Suppression is set for every key released, not only F10.
        e.SuppressKeyPress = True
        Select Case e.KeyCode
            'súgó keverkezelése
            Case Keys.F10
                Process.Start("Explorer", My.Application.Info.DirectoryPath)
            Case Else
        End Select
    End Sub

End Class
