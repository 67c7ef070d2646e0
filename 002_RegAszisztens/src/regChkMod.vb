Imports System.IO
Imports System.Management

Module regChkMod
    ''' <summary>
    ''' Program folder path with a trailing backslash, so "reg\reg.key" and "reg\reg.dat" can be
    ''' appended directly.
    ''' </summary>
    Dim prgDir As String = String.Concat(My.Application.Info.DirectoryPath.ToString, "\")
    ''' <summary>
    ''' First character of the program directory, used as the drive letter whose volume serial the
    ''' key is tied to.
    ''' </summary>
    Dim prgDrive As String = Mid(My.Application.Info.DirectoryPath, 1, 1)
    Dim strHddSerial As String = ""
    Dim strEncKey As String = ""
    Dim strDecKey As String = ""
    Dim strDrvLet As String = ""
    ''' <summary>
    ''' Holds the first line of reg.key once programActivatonChk has read it; chkRegKey and
    ''' chkKeyDat both read it from here, so programActivatonChk must run before either.
    ''' </summary>
    Dim keyFile As String = ""
    Dim fileStream As FileStream
    Dim streamWriter As StreamWriter
    Dim valasz As Int32
    Dim prgID As String

    ''' <summary>
    ''' Reads the key line, checks its embedded expiry date against today, and then hands the line
    ''' to chkRegKey for the format and drive checks; every failure path ends the process with End.
    ''' </summary>
    Public Sub programActivatonChk()
        Dim strLicDate As String
        Dim year As String
        Dim month As String
        Dim day As String
        Dim strToday As String
        Dim readLic As String

        Try
            LogMod.Log("programActivatonChk()", False)

            ' A licence file beolvasása   
            Using sr As StreamReader = New StreamReader(prgDir & "reg\reg.key")
                readLic = sr.ReadLine
                Console.WriteLine(readLic)
            End Using

            LogMod.Log("A reg.key beolvasva sikeresen.", False)
            keyFile = readLic ' A licence file mentése

            ' Characters 13 to 15 of the key are the three-letter date code; stringToDate turns it
            ' into yyMMdd digits and the "20" prefix makes a yyyyMMdd string comparable with
            ' strNow().
            strLicDate = "20" + stringToDate(Mid(readLic, 13, 3))
            year = Mid(strLicDate, 1, 4)
            month = Mid(strLicDate, 5, 2)
            day = Mid(strLicDate, 7, 2)
            strToday = strNow() ' A mai nap kiolvasása

            ' Both sides are eight-digit yyyyMMdd strings, so string order matches date order; for
            ' example "20100102" < "20100110" because the seventh characters compare as '0' < '1'.
            If strLicDate < strToday Then
                LogMod.Log("A program használati ideje lejárt. (" & year & "." & month & "." & day & ")", False)
                MsgBox("A program használati ideje lejárt. (" & year & "." & month & "." & day & ")" + Chr(13) + "A hosszabításhoz vegye fel a kapcsolatot az Lanvaria Kiadóval!", vbInformation, "Figyelem!")
                valasz = MsgBox("Szeretné törölni a regisztrációt?", vbYesNo, "Regisztráció törlése...")
                ' 6 is the value MsgBox returns for the Yes button.
                If valasz = 6 Then
                    LogMod.Log("A regisztráció törlése:", False)
                    ' These paths are relative, so they resolve against the current working
                    ' directory rather than prgDir, which the reads use.
                    If My.Computer.FileSystem.FileExists("reg\reg.dat") Then
                        My.Computer.FileSystem.DeleteFile("reg\reg.dat")
                        LogMod.Log("- reg.dat törölve", False)
                    End If

                    If My.Computer.FileSystem.FileExists("reg\reg.key") Then
                        My.Computer.FileSystem.DeleteFile("reg\reg.key")
                        LogMod.Log("- reg.key törölve", False)
                    End If

                    If My.Computer.FileSystem.FileExists("reg\reg.ini") Then
                        My.Computer.FileSystem.DeleteFile("reg\reg.ini")
                        LogMod.Log("- reg.ini törölve", False)
                    End If
                    LogMod.Log("A regisztráció törölve.", False)
                    MsgBox("A regisztráció törlése sikeres volt. Vegye fel a kapcsolatot a kiadóval az ismételt regisztráció ügyében!", vbInformation, "Figyelem!")
                End If
                LogMod.Log("A program kilép.", False)
                End

            ElseIf strLicDate < strToday Then
                LogMod.Log("FIGYELEM! A program használati ideje lejárt, azonban a program korlátlan verzióban fut. (" & year & "." & month & "." & day & ")", False)
            Else
                LogMod.Log("### A program használati ideje még nem járt le: " & year & "." & month & "." & day & ")", False)
            End If


            ' Reached only when the date check did not end the program.
            chkRegKey(readLic)

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-001) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-001) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Sub

    Private Function getHddId(ByVal strDrive As String)
        Try
            LogMod.Log("getHddId()", False)

            ' Queries WMI for the logical disk with the given letter, for example "C" becomes
            ' DeviceID='C:'.
            Dim dsk As New Management.ManagementObject("Win32_LogicalDisk.DeviceID='" & strDrive & ":'")

            dsk.Get()
            ' VolumeSerialNumber is the volume's serial as a string; its character codes feed the
            ' checksums in keyEncode and keyDecode.
            getHddId = dsk("VolumeSerialNumber").ToString()

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-002) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-002) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try
    End Function


    ''' <summary>
    ''' Inverse of stringToDate: each number is offset from 'A', so year 10, month 1, day 2 give
    ''' "KBC".
    ''' </summary>
    Private Function dateToString(ByVal y As Integer, ByVal m As Integer, ByVal d As Integer)
        LogMod.Log("dateToString()", False)

        Try
            Dim strDate As String = ""

            strDate = Chr(y + 65) & Chr(m + 65) & Chr(d + 65)
            dateToString = strDate

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-003) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-003) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try
    End Function

    ''' <summary>
    ''' Each of the three characters minus 65 ('A') gives year, month and day; "KBC" gives 10, 1 and
    ''' 2, and the zero padding below turns that into "100102".
    ''' </summary>
    Public Function stringToDate(ByVal dateCode As String)
        LogMod.Log("stringToDate()", False)

        Try
            Dim tmpStr As String = ""
            Dim year As Integer = 0
            Dim month As Integer = 0
            Dim day As Integer = 0

            year = Int(Asc(Mid(dateCode, 1, 1)) - 65)
            month = Int(Asc(Mid(dateCode, 2, 1)) - 65)
            day = Int(Asc(Mid(dateCode, 3, 1)) - 65)

            ' Padding keeps every part at two digits so the result is always six characters for
            ' values 0 to 99.
            If year < 10 Then
                tmpStr = "0" + year.ToString
            Else
                tmpStr = year.ToString
            End If

            If month < 10 Then
                tmpStr = tmpStr + "0" + month.ToString
            Else
                tmpStr = tmpStr + month.ToString
            End If

            If day < 10 Then
                tmpStr = tmpStr + "0" + day.ToString
            Else
                tmpStr = tmpStr + day.ToString
            End If

            stringToDate = tmpStr
        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-004) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-004) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Function

    ''' <summary>
    ''' Validates the key layout "XXXXX-XXXXX-XXX-XXX": characters 1 to 11 are the drive-bound part,
    ''' 13 to 15 the date code, and 17 to 19 a checksum of that date code.
    ''' </summary>
    Private Sub chkRegKey(ByVal regKey As String)
        LogMod.Log("chkRegKey()", False)

        Try
            ' Exits before any Mid call would work on a line too short to hold all four groups.
            If regKey.Length < 19 Then
                LogMod.Log("A regisztrációs kód hibás.", False)
                MsgBox("A regisztrációs kód hibás!", MsgBoxStyle.Critical, "Hibás kód...")
                LogMod.Log("A program kilép.", False)
                End
            End If

            If (Mid(regKey, 6, 1) <> "-") Or (Mid(regKey, 12, 1) <> "-") Or (Mid(regKey, 16, 1) <> "-") Then
                LogMod.Log("A regisztrációs kód formátuma hibás! (XXXXX-XXXXX-XXX-XXX)", False)
                MsgBox("A regisztrációs kód formátuma hibás! (XXXXX-XXXXX-XXX-XXX)", MsgBoxStyle.Critical, "Hibás kód...")
                LogMod.Log("A program kilép.", False)
                End
            End If

            ' The last three characters must equal the sum of the date code's character codes; for
            ' "KBC" that is 75+66+67 = 208, so the key must end in "208". Non-numeric text here
            ' makes Int throw, which lands in the regChkMod-005 handler.
            If Int(Mid(regKey, 17, 3)) <> getAsciiSum(Mid(regKey, 13, 3)) Then
                LogMod.Log("A regisztrációs kód hibás!", False)
                MsgBox("A regisztrációs kód hibás!", MsgBoxStyle.Critical, "Hibás kód...")
                LogMod.Log("A program kilép.", False)
                End
            End If

            ' strDrvLet must be set before keyDecode, because keyDecode reads the serial of the
            ' drive stored here.
            strDrvLet = prgDrive
            strHddSerial = getHddId(prgDrive)
            strEncKey = keyEncode(strHddSerial)
            ' keyDecode returns "True" or "False" as a string; comparing with False converts it
            ' back to Boolean.
            If keyDecode(Mid(keyFile, 1, 11)) = False Then
                LogMod.Log("A regisztrációs kód helytelen!", False)
                MsgBox("A regisztrációs kód helytelen, aminek több oka is lehet: pl. a programot telepítés után áthelyezték egy másik adathordozóra. Javasolt a regisztrációs fájlok törlése a RegAszisztens program segítségével, majd a program újra regisztrálása.", MsgBoxStyle.Critical, "Hibás kód...")
                LogMod.Log("A program kilép.", False)
                End
            End If

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-005) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-005) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Sub

    ''' <summary>
    ''' Builds today's date as yyyyMMdd, the same shape as the licence date in programActivatonChk.
    ''' </summary>
    Private Function strNow()
        LogMod.Log("strNow()", False)

        Try
            Dim strToday As String = ""
            ' Assigning the integer year to a String converts it implicitly; four-digit years need
            ' no padding.
            strToday = Now.Year

            If Now.Month < 10 Then
                strToday = strToday + "0" + Now.Month.ToString
            Else
                strToday = strToday + Now.Month.ToString
            End If

            If Now.Day < 10 Then
                strToday = strToday + "0" + Now.Day.ToString
            Else
                strToday = strToday + Now.Day.ToString
            End If

            strNow = strToday

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-006) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-006) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Function

    ''' <summary>
    ''' Reverses keyEncode for the current drive. The first character is the random letter and
    ''' characters 2 to 5 hold the serial's character sum plus that letter's code; subtracting the
    ''' code must give the current serial's sum.
    ''' </summary>
    Public Function keyDecode(ByVal strKey As String)
        LogMod.Log("keyDecode()", False)

        Try
            Dim encSum As Integer
            Dim ivKey As String
            Dim decSum As Integer
            Dim ascID As Integer
            Dim result As Boolean

            ivKey = getHddId(strDrvLet) 'iv-value
            encSum = getAsciiSum(ivKey) ' encode value
            ascID = Asc(Mid(strKey, 1, 1))
            ' For key "F0682-…", the letter 'F' is 70 and "0682" is 682, so decSum is 612, which
            ' must equal getAsciiSum of the live volume serial.
            decSum = Int(Mid(strKey, 2, 4)) - ascID

            result = False
            If encSum = decSum Then
                result = True
            End If

            keyDecode = result.ToString

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-007) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-007) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Function
    ''' <summary>
    ''' Builds the 11-character drive-bound part: a random letter, the serial's character sum plus
    ''' the letter's code, a dash and five random characters.
    ''' </summary>
    Public Function keyEncode(ByVal strKey As String)
        LogMod.Log("keyEncode()", False)

        Try
            Dim sum As Integer
            sum = getAsciiSum(strKey)

            Dim tmpStr As String = ""
            Dim strEncKey As String = ""
            Dim intRandom As Integer = 0

            ' Random.Next excludes its upper bound, so the letter is between 'A' (65) and 'Y'
            ' (89).
            intRandom = GetRandom(65, 90)
            tmpStr = Chr(intRandom).ToString
            strEncKey = tmpStr
            ' The padding test uses the bare sum, not sum plus the letter code; with sum 612 and
            ' letter 70 the text is "0" + "682", four digits, as keyDecode expects.
            If sum < 1000 Then
                strEncKey = strEncKey + "0"
            End If
            strEncKey = strEncKey + (Int(sum + intRandom).ToString + "-" + getRanStr(5))
            keyEncode = strEncKey

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-008) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-008) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try
    End Function

    ''' <summary>
    ''' Adds the character codes of every character, for example "AB" gives 65+66 = 131; an empty
    ''' string gives 0.
    ''' </summary>
    Public Function getAsciiSum(ByVal strKey As String)
        LogMod.Log("getAsciiSum()", False)

        Try
            Dim iSum As Integer = 0
            Dim iAscii As Integer = 0
            Dim i As Integer

            For i = 1 To strKey.Length
                iAscii = Asc(Mid(strKey, i, 1))
                iSum = iSum + iAscii
            Next
            getAsciiSum = iSum

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-009) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-009) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try
    End Function

    Private Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        LogMod.Log("GetRandom()", False)

        Try
            ' Static keeps one Random instance across calls, so rapid successive calls do not
            ' reuse the same time-based seed.
            Static Generator As System.Random = New System.Random()
            Return Generator.Next(Min, Max)

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-010) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-010) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try
    End Function

    Private Function getRanStr(ByVal intLenStr As Integer)
        LogMod.Log(" getRanStr()", False)

        Dim ranCh As String = ""
        Dim tmpCh As String = ""

        Try
            For i = 1 To intLenStr
                ' Next(1, 3) yields 1 or 2, so each position is a letter 'A' to 'Y' or a digit '1'
                ' to '8' with roughly equal chance.
                Dim ranIn As Integer = GetRandom(1, 3)
                If ranIn = 1 Then
                    tmpCh = Chr(GetRandom(65, 90))
                Else
                    tmpCh = Chr(GetRandom(49, 57))
                End If

                ranCh = ranCh + tmpCh
            Next
            getRanStr = ranCh

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-011) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-011) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Function

    ''' <summary>
    ''' Checks that reg.dat belongs with reg.key: its first line must equal the character sum of
    ''' prgID plus the character sum of the key line loaded earlier into keyFile.
    ''' </summary>
    Public Sub chkKeyDat()
        LogMod.Log("chkKeyDat()", False)

        Try
            Dim tmpSum As Integer
            Dim readSum As String
            Dim romSum As Integer
            Dim keySum As Integer

            Using sr As StreamReader = New StreamReader(prgDir & "reg\reg.dat")
                readSum = sr.ReadLine
                Console.WriteLine(readSum)
            End Using

            LogMod.Log("A key.dat beolvasása.", False)

            romSum = getAsciiSum(prgID)
            keySum = getAsciiSum(keyFile)
            tmpSum = romSum + keySum
            ' A first line that is not numeric makes Int throw, which is handled as regChkMod-012
            ' and ends the program.
            If Int(readSum) <> Int(tmpSum) Then
                LogMod.Log("### A regisztrációs fájlok sérültek. A key és dat nem párok!", False)
                MsgBox("Hiba! Figyelem a regisztrációs fájlok megsérültek. Kérjk vegye fel a kapcsolatot a kidaóval.", MsgBoxStyle.Critical, "Hiba!")
                LogMod.Log("A program kilép.", False)
                End
            End If

        Catch exc As Exception
            LogMod.Log("### HIBA (kód: regChkMod-012) " + exc.Message, False)
            MsgBox("### HIBA (kód: regChkMod-012) " + exc.Message, MsgBoxStyle.Critical, "Hiba!")
            LogMod.Log("A program kilép.", False)
            End
        End Try

    End Sub
End Module
