Module OnlineReg

    Private Const strUrl As String = "http://support.example/support/2015/support.php"

    Private fileStream As System.IO.FileStream
    Private streamWriter As System.IO.StreamWriter
    Private intMaxRegCount As Integer = 0

    Public strHddSerial As String = ""

    Public strEncKey As String = ""
    Public strDecKey As String = ""
    Public strDrvLet As String = ""

    Public loggedUserName As String = ""
    Public loggedUserPw As String = ""

    Public regStateAfterReg As Boolean = True
    Private prgDir As String = ""
    Private prgDrive As String = ""
    Private onlineMethod As Boolean = False
    Private reg_Key As String = ""
    Private startExe As String = ""

    'Ellenőrzi, hogy a felhasználó - jelszó páros létezik-e a szerveroldali adatbázisban.
    Public Function chkUserAndPw(user As String, pw As String) As Integer

        LogMod.Log("chkUserAndPw()")

        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim res As String
            Dim reader As System.IO.StreamReader
            Dim strR As String = strUrl & "?mode=userchk&username=" & Uri.EscapeDataString(user) & "&password=" & Uri.EscapeDataString(pw)
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()

            If (res = "1") Then ' A válasz paraméter '1', ha van regisztráció az adott usernévvel, tehát létezik az adatbázisban.
                Cursor.Current = Cursors.Default
                Return 1
            Else
                Cursor.Current = Cursors.Default
                Return 0
            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            LogMod.Log("### Hiba történt! (Kód:008) " & ex.Message)
            MsgBox("Hiba történt! (Kód:008) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen azonosítás...")
            Return 2
        End Try

    End Function

    Public Function onlineRegInDb(user As String, pw As String, prg As String) As Boolean

        Try
            LogMod.Log("onlineRegInDb()")

            Dim intCount As Integer = getRegCount(user, prg)
            intMaxRegCount = getRegCountMax(user, prg)

            'Amennyiben az adott prg kódra nincs regisztráció a szerveroldali adatbázisban, meghívjuk az insertReg rutint, ami beszúrja az első rekordot.
            If (intCount = 0) Then
                Call insertReg(user, pw, prg)
                'Amennyiben a maximális számon belül újra regisztrál, meghívjuk az updateReg rutint, ami növeli a meglevő rekord "regcount" mezőjének értékét.
            ElseIf (intCount > 0 And intCount < intMaxRegCount) Then
                intCount += 1
                updateReg(user, pw, prg, intCount)
                'Amennyiben a regisztrációk száma elérte a maximális számot, akkor hibaüzenetet kap, hogy vegye fel a kapcsolatot a kiadóval.
            Else
                MsgBox("Az Ön regisztrációinak a száma (AP-" + prg + " kód, név: " + MainFrm.findNameOfTask(prg) + ") elérte a maximális számot (" + intMaxRegCount.ToString() + " db). Amennyiben szeretne regisztrálni, vegye fel a kapcsolatot a kiadóval.", MsgBoxStyle.Critical, "Sikertelen regisztráció...")
                Return False
            End If

            Return True

        Catch ex As Exception
            LogMod.Log("### Hiba történt! (Kód:009) " & ex.Message)
            MsgBox("Hiba történt! (Kód:009) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Lekérdezi a "regcount"-ot, 0-val tér vissza, ha nincs még regisztáció. (Amikor először regisztrál.)
    Private Function getRegCount(user As String, prg As String)

        Try

            LogMod.Log("getRegCount()")

            Dim reader As System.IO.StreamReader
            Dim res As String = ""
            Dim strR As String = strUrl & "?mode=regcount&username=" & Uri.EscapeDataString(user) & "&prg=" & Uri.EscapeDataString(prg)
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()
            Return Int(res)

        Catch ex As Exception
            LogMod.Log("Hiba történt! (Kód:010) " & ex.Message)
            MsgBox("Hiba történt! (Kód:010) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Lekérdezi a maximális erre az AP-kódra vonatkozó regisztrációk számát.
    Private Function getRegCountMax(user As String, prg As String)

        Try

            LogMod.Log("getRegCountMax()")

            Dim reader As System.IO.StreamReader
            Dim res As String = ""
            Dim strR As String = strUrl & "?mode=maxreg&username=" & Uri.EscapeDataString(user) & "&prg=" & Uri.EscapeDataString(prg)
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()
            Return Int(res)

        Catch ex As Exception
            LogMod.Log("Hiba történt! (Kód:011) " & ex.Message)
            MsgBox("Hiba történt! (Kód:011) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Ha még nincs ilyen regisztráció beállítva (tehát ez az adott gépre történő első regisztráció) a szerveroldali adatbázisban, beszúr egy új rekordot
    Private Sub insertReg(user As String, pw As String, prg As String)

        LogMod.Log("insertReg()")

        Try
            Dim res As String
            Dim reader As System.IO.StreamReader
            Dim strR As String = strUrl & "?mode=regins&username=" & Uri.EscapeDataString(user) & "&password=" & Uri.EscapeDataString(pw) & "&prg=" & Uri.EscapeDataString(prg)
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()

            If res = "ok" Then
                LogMod.Log("A válasz rendben megérkezett.")
                Call writeKeyFile(user, prg)
                Call writeKeyDat(prg)
                Call writeRegIni(prg)
            Else
                LogMod.Log("Hiba! A szerver válaszsa: az insert nem sikerült.")
                MsgBox("A szerver elutasított a regisztrációt! Kérjük vegye fel a kapcsolatot a kidaóval!", MsgBoxStyle.Critical, "Hiba!")
                LogMod.Log("A program bezáródik.")
                End
            End If

        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:012) " & ex.Message)
            MsgBox("Hiba történt! (Kód:012) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Sub

    'Ha már volt ilyen regisztráció beállítva, ez az a második gép, vagy a második regisztráció
    Private Sub updateReg(user As String, pw As String, prg As String, regCount As Integer)

        LogMod.Log("updateReg()")

        Try

            Dim res As String
            Dim reader As System.IO.StreamReader
            Dim strR As String = strUrl & "?mode=regupd&username=" & Uri.EscapeDataString(user) & "&password=" & Uri.EscapeDataString(pw) & "&prg=" & Uri.EscapeDataString(prg) & "&regcount=" & regCount.ToString()
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()

            If res = "ok" Then
                LogMod.Log("A válasz rendben megérkezett.")
                Call writeKeyFile(user, prg)
                Call writeKeyDat(prg)
                Call writeRegIni(prg)
            Else
                LogMod.Log("Hiba! A szerver válasza: az update nem sikerült.")
                MsgBox("A szerver elutasított a regisztrációt! Kérjük vegye fel a kapcsolatot a kidaóval!", MsgBoxStyle.Critical, "Hiba!")
                LogMod.Log("A program bezáródik.")
                End
            End If

        Catch ex As Exception
            LogMod.Log("###Hiba történt! (Kód:013) " & ex.Message)
            MsgBox("Hiba történt! (Kód:013) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Sub

    'Lekérdezi a "regTime" attribútum értékét az adott felhasználónak az adott prg kódra.
    Private Function getRegTime(user As String, prg As String)

        Try

            LogMod.Log("getRegTime()")

            Dim reader As System.IO.StreamReader
            Dim res As String = ""
            Dim strR As String = strUrl & "?mode=regtime&username=" & Uri.EscapeDataString(user) & "&prg=" & Uri.EscapeDataString(prg)
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            res = reader.ReadToEnd
            response.Close()
            hReq.Abort()
            Return res

        Catch ex As Exception
            LogMod.Log("Hiba történt! (Kód:014) " & ex.Message)
            MsgBox("Hiba történt! (Kód:014) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Ezen rutin végzi az licence-kulcs előállítását. Ez a license-kulcs kerül kiírásra a reg.key fájlba.
    Public Sub writeKeyFile(user As String, prg As String)

        Try

            LogMod.Log("writeKeyFile()")

            Dim regTimeStr As String = getRegTime(user, prg)

            'Ha nem sikerül letölteni a regTime attribútum értékét, akkor hibaüzenet jelenik meg.
            If (regTimeStr = "0") Or (regTimeStr = "") Then
                LogMod.Log("Hiba! A regTime letöltése sikertelen volt.")
                MsgBox("Hiba a regisztráció során! Ezt a programot (AP-" & prg & ") nem lehet regisztrálni, aminek több oka is lehet (már nem forgalmazzák, sérült programcsomag, stb.). A hiba pontos kiderítéséhez vegye fel a kapcsolatot a kaidóval!", MsgBoxStyle.Critical, "Hiba!")
                LogMod.Log("A program bezáródik.")
                End
            Else
                LogMod.Log("regTime lekérve")
            End If

            'Ha sikerül letölteni a regTime attribútum értékét, akkor készül a license-kulcs a következők szerint.
            '(A license-kulcs a "reg.key" fájlban helyezkedik el az /[telepített_prg_főkönyvtára]/reg/ alatt.)
            'Az előállított kulcs 3 különböző értékből tevődik össze, állomásuk: 
            '       A gépazonosító, ami a winchester VolumeSerialNumber azonosítója, ezt titkosít(kiírt).
            '       A szerverről lekért regTime dátum, Ascii-szerű betű-kódolással.
            '       Összeget, amit egy algoritmus ellenőrzésére állítunk elő, ezt szintén kiírjuk Ascii-szerű betű-kódolással.
            Dim strRegTime As String = dateToString(Mid(regTimeStr, 1, 2), Mid(regTimeStr, 3, 2), Mid(regTimeStr, 5, 2))
            Dim strRegTimeAscii As String = getAsciiSum(strRegTime)
            Dim strPath As String = MainFrm.getRegPathFromAp(prg)
            Dim drLet As String = Mid(strPath, 1, 1)
            strEncKey = keyEncode(getHddId(drLet))

            'Fájl kiírása
            If My.Computer.FileSystem.FileExists(strPath & "\reg\reg.key") Then
                LogMod.Log("A fájl törölve: " & strPath & "\reg\reg.key")
                My.Computer.FileSystem.DeleteFile(strPath & "\reg\reg.key")
            End If
            fileStream = New System.IO.FileStream(strPath & "\reg\reg.key", IO.FileMode.Create, IO.FileAccess.Write)
            streamWriter = New System.IO.StreamWriter(fileStream)
            reg_Key = strEncKey & "-" & strRegTime & "-" & strRegTimeAscii
            streamWriter.WriteLine(reg_Key)
            streamWriter.Close()
            fileStream.Close()
            LogMod.Log("A fájl kiírva: " & strPath & "\reg\reg.key")

        Catch ex As System.IO.DirectoryNotFoundException
            LogMod.Log("Hiba! A program nem találja a telepítési mappát a reg bejegyzés alapján.")
        Catch ex As Exception
            LogMod.Log("### HIBA Hiba történt! (Kód:015) " & ex.Message)
            MsgBox("Hiba történt! (Kód:015) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Sub

    'Előállítja a "reg.dat" fájlhoz szükséges számot a reg.key tartalmából és a prg kódból, majd kiírja.
    Public Sub writeKeyDat(prg As String)

        Try

            LogMod.Log("writeKeyDat()")

            'Az előállított szám két különböző szám értékéből lett előállítva, ezeknek az értékét adja össze. (ld. alább)
            Dim keyDatNumber As Integer
            Dim regAsciiNumber As Integer = getAsciiSum(reg_Key)
            Dim prgAsciiNumber As Integer = getAsciiSum(prg)

            keyDatNumber = regAsciiNumber + prgAsciiNumber

            ' A kiírásának meghatározott útvonalát adjuk meg.
            Dim regPath As String = MainFrm.getRegPathFromAp(prg)
            Dim drLet As String = Mid(regPath, 1, 1)

            'A fájl létrehozása, írása
            fileStream = New System.IO.FileStream(regPath & "\reg\reg.dat", IO.FileMode.Create, IO.FileAccess.Write)
            streamWriter = New System.IO.StreamWriter(fileStream)
            streamWriter.WriteLine(keyDatNumber.ToString())
            streamWriter.Close()
            fileStream.Close()
            LogMod.Log("A " & regPath & "\reg\reg.dat kiírva")

        Catch ex As System.IO.DirectoryNotFoundException
            LogMod.Log("Hiba! A program nem találja a telepítési mappát a reg bejegyzés alapján.")

        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:016) " & ex.Message)
            MsgBox("Hiba történt! (Kód:016) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Sub

    ' A megadott dátumból ír ki egy Ascii-szerű karakteres kódolást, az y-m-d mintának megfelelően. Minden érték 65-el van megnövelve.
    Public Function dateToString(y As Integer, m As Integer, d As Integer)

        Try

            LogMod.Log("dateToString()")

            Dim dateStr As String = ""

            dateStr = Chr(y + 65) & Chr(m + 65) & Chr(d + 65)

            Return dateStr

        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:004) " & ex.Message)
            MsgBox("Hiba történt! (Kód:004) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Egy winchester VolumeSerialNumber értékét adja vissza a dos-os betűmegjelölés alapján.
    Public Function getHddId(strDrive As String)

        Try

            LogMod.Log("getHddId()")

            Dim hardDiskInfo As Management.ManagementObject

            hardDiskInfo = New System.Management.ManagementObject("Win32_LogicalDisk.DeviceID=" & Chr(39) & strDrive & ":" & Chr(39))
            hardDiskInfo.Get()

            Return hardDiskInfo("VolumeSerialNumber").ToString

        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:003) " & ex.Message)
            MsgBox("Hiba történt! (Kód:003) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'Létrehozza a regisztrációs információt titkosított formában, a reg.ini fájlt.
    Public Sub writeRegIni(prg As String)

        Try

            LogMod.Log("writeRegIni()")

            Dim strPath As String = MainFrm.getRegPathFromAp(prg)

            Dim strToday As String = todayToString()
            Dim fs As New System.IO.FileStream(strPath & "\reg\reg.ini", System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Dim sw As New System.IO.StreamWriter(fs)
            sw.WriteLine(intToAsciiString(Int(strToday)))
            sw.Close()
            fs.Close()
            LogMod.Log(strPath & "\reg\reg.ini fájl kiírva")

        Catch ex As System.IO.DirectoryNotFoundException
            LogMod.Log("Hiba! A program nem találja a telepítési mappát a reg bejegyzés alapján.")
        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:ActivatorMod-002) " & ex.Message)
            MsgBox("Hiba történt! (Kód:ActivatorMod-002) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Sub

    'Visszaadja a mai napot Ascii-betűk között, mint String. (Ez kerül kiírásra majd a reg.ini fájlba.)
    Public Function todayToString()

        Try

            LogMod.Log("todayToString()")

            Dim strToday As String = ""
            strToday = Today.Year.ToString()
            'A hónap és a nap esetében kell ellenőrizni, hogy egy vagy két számjegyű értékről van-e szó
            If (Today.Month < 10) Then
                strToday &= "0" & Today.Month.ToString()
            Else
                strToday &= Today.Month.ToString()
            End If
            If (Today.Day < 10) Then
                strToday &= "0" & Today.Day.ToString()
            Else
                strToday &= Today.Day.ToString()
            End If
            Return strToday

        Catch ex As Exception
            LogMod.Log("### HIBA történt! (Kód:ActivatorMod-003) " & ex.Message)
            MsgBox("Hiba történt! (Kód:ActivatorMod-003) " & ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztáció...")
            LogMod.Log("A program bezáródik.")
            End
        End Try

    End Function

    'A paraméterként megadott intNumber számot átváltja Ascii értékkel, amit önálló kódrészként egymás után 3 karakteren ír ki
    Public Function intToAsciiString(intNumber As Integer)

        LogMod.Log("intToAsciiString()")

        Dim strIntNumber As String = intNumber.ToString()
        Dim strAscii As String = ""
        Dim chrTemp As Char = Chr(0)
        If (strIntNumber = "") Then
            Return 0
        End If

        For i As Integer = 1 To strIntNumber.Length
            chrTemp = Mid(strIntNumber, i, 1)
            If (Asc(chrTemp) < 10) Then
                strAscii &= "00" & Asc(chrTemp).ToString()
            ElseIf (Asc(chrTemp) < 100) Then
                strAscii &= "0" & Asc(chrTemp).ToString()
            Else
                strAscii &= Asc(chrTemp).ToString()
            End If
        Next

        Return strAscii

    End Function

    'Visszaad egy karakteres értéket az Ascii értékekből. 3 karaktert vesz, mint egy karakter Ascii kódja.
    Public Function asciiStringToStr(strAscii As String)

        LogMod.Log("asciiStringToStr()")

        Dim strTemp As String
        Dim strRes As String = ""
        Dim cTemp As Char

        If (strAscii = "") Then
            Return ""
        End If

        For i As Integer = 1 To strAscii.Length Step 3
            strTemp = Mid(strAscii, i, 3)
            cTemp = Chr(Int(strTemp))
            strRes &= cTemp
        Next

        Return strRes

    End Function

    'Ellenőrzi, hogy van-e kapcsolat a szerverrel.
    Public Function chkConnectWithServer() As Boolean

        Try

            LogMod.Log("chkConnectWithServer()")

            Dim res As Boolean = False
            Dim resStr As String
            Dim reader As System.IO.StreamReader
            Dim strR As String = "http://support.example/support/2015/offline_reg_admin/net_test.php"
            Dim hReq As System.Net.WebRequest = System.Net.WebRequest.Create(strR)
            Dim response As System.Net.WebResponse = hReq.GetResponse()
            reader = New System.IO.StreamReader(response.GetResponseStream())
            resStr = reader.ReadToEnd
            response.Close()

            If (resStr = "ok") Then
                res = True
                LogMod.Log("Van kapcsolat a szerverrel.")
            Else
                LogMod.Log("Nincs kapcsolat a szerverrel")
                res = False
            End If

            Return res

        Catch ex As Exception
            LogMod.Log("Hiba a szerverrel való kapcsolat ell.-kor.")
            Return False
        End Try

    End Function

End Module
