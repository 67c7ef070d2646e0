Imports System.Text.RegularExpressions

Public Class offlineRegForm

    ''' <summary>
    ''' Runs when this form is disposed. It enables and focuses the main form again, whichever path
    ''' led to disposal.
    ''' </summary>
    Private Sub offlineRegForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        MainFrm.Enabled = True
        MainFrm.Select()
    End Sub

    ''' <summary>
    ''' Validates the mandatory fields and asks for confirmation. It then builds the registration
    ''' XML, writes the checksum to req.ini and finally writes the exported file. A failure at any
    ''' step stops the steps after it.
    ''' </summary>
    Private Sub ForwardBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardBtn.Click
        Dim regDataXML As String
        Dim i As Integer
        Dim wantSave As Integer
        Dim dlgSave As SaveFileDialog
        LogMod.Log("A 'Tovább' gombra kattintott.", False)

        ' The checks run in field order and stop at the first empty field, so only one field is
        ' marked red at a time. Its TextChanged handler turns it light yellow again once the user
        ' types. Position and phone are never checked and may be empty.
        If nameOfSchool.Text = "" Then
            LogMod.Log("Nem adta meg az iskola nevét, és mivel ez kötelező adat, ezért nem haladhat tovább!", False)
            MsgBox("Nem adta meg az iskola nevét, és mivel ez kötelező adat, ezért nem haladhat tovább!", MsgBoxStyle.Critical, "Hiányos adat")
            nameOfSchool.Select()
            nameOfSchool.BackColor = Drawing.Color.Red
            Exit Sub
        End If
        If nameOfWorker.Text = "" Then
            LogMod.Log("Nem adta meg az Ön nevét, és mivel ez kötelező adat, ezért nem haladhat tovább!", False)
            MsgBox("Nem adta meg az Ön nevét, és mivel ez kötelező adat, ezért nem haladhat tovább!", MsgBoxStyle.Critical, "Hiányos adat")
            nameOfWorker.Select()
            nameOfWorker.BackColor = Drawing.Color.Red
            Exit Sub
        End If
        If userName.Text = "" Then
            LogMod.Log("Nem adta meg a felhasználói nevét (amit az Lanvaria Tudástárban regisztrált), és mivel ez kötelező adat, ezért nem haladhat tovább!", False)
            MsgBox("Nem adta meg a felhasználói nevét (amit az Lanvaria Tudástárban regisztrált), és mivel ez kötelező adat, ezért nem haladhat tovább!", MsgBoxStyle.Critical, "Hiányos adat")
            userName.Select()
            userName.BackColor = Drawing.Color.Red
            Exit Sub
        End If
        If passWord.Text = "" Then
            LogMod.Log("Nem adta meg a jelszót, és mivel ez kötelező adat, ezért nem haladhat tovább!", False)
            MsgBox("Nem adta meg a jelszót, és mivel ez kötelező adat, ezért nem haladhat tovább!", MsgBoxStyle.Critical, "Hiányos adat")
            passWord.Select()
            passWord.BackColor = Drawing.Color.Red
            Exit Sub
        End If
        If eMail.Text = "" Then
            LogMod.Log("Nem adta meg az e-mail címet, és mivel ez kötelező adat, ezért nem haladhat tovább!", False)
            MsgBox("Nem adta meg az e-mail címet, és mivel ez kötelező adat, ezért nem haladhat tovább!", MsgBoxStyle.Critical, "Hiányos adat")
            eMail.Select()
            eMail.BackColor = Drawing.Color.Red
            Exit Sub
        End If
        ' The format test comes after the emptiness test, so an empty address gets the
        ' missing-data message rather than the format message.
        If emailaddresscheck(eMail.Text) = False Then
            LogMod.Log("A megadott e-mail cím formátuma nem megfelelő!", False)
            MsgBox("A megadott e-mail cím formátuma nem megfelelő! Kérem javítsa!", MsgBoxStyle.Critical, "Helytelen formátum...")
            eMail.Select()
            eMail.BackColor = Drawing.Color.Red
            Exit Sub
        End If

        ' The form stays disabled while the confirmation box is open. The No answer, the cancelled
        ' save dialog and the Finally block each set Enabled back to True.
        Me.Enabled = False


        ' The summary lists every mandatory field, including the password, so the user can check
        ' the values before anything is written.
        wantSave = MsgBox("Figyelem! Helyesek a megadott adatok?" & vbCr & vbCr & _
        "Az intézmény neve: " & nameOfSchool.Text & vbCr & _
        "Az Ön neve: " & nameOfWorker.Text & vbCr & _
        "Az Ön e-mail címe: " & eMail.Text & vbCr & _
        "Az Ön felhasználói neve: " & userName.Text & vbCr & _
        "Az Ön jelszava: " & passWord.Text, MsgBoxStyle.YesNo, "Figyelem!")

        ' Any answer other than Yes returns the user to editing, and every entered value is kept.
        If wantSave <> MsgBoxResult.Yes Then
            LogMod.Log("A felhasználó korrogálni szeretné a megadott adatokat.", False)
            Me.Enabled = True
            Exit Sub
        End If

        ' Every text value below goes through SecurityElement.Escape. It turns <, >, &, quotes and
        ' apostrophes into entities, so "A&B" becomes "A&amp;B" and typed text cannot break the
        ' element structure.
        LogMod.Log("A felhasználó elfogadta a megadott adatokat.", False)

        'az XML összeállítása
        regDataXML = "<offlinereg>" & _
                    "<userData>" & _
                    "<nameOfSchool>" & System.Security.SecurityElement.Escape(nameOfSchool.Text) & "</nameOfSchool>" & _
                    "<nameOfWorker>" & System.Security.SecurityElement.Escape(nameOfWorker.Text) & "</nameOfWorker>" & _
                    "<positionOfWorker>" & System.Security.SecurityElement.Escape(positionOfWorker.Text) & "</positionOfWorker>" & _
                    "<phone>" & System.Security.SecurityElement.Escape(telefonOfWorker.Text) & "</phone>" & _
                    "<userName>" & System.Security.SecurityElement.Escape(userName.Text) & "</userName>" & _
                    "<passWord>" & System.Security.SecurityElement.Escape(passWord.Text) & "</passWord>" & _
                    "<emailAdresss>" & System.Security.SecurityElement.Escape(eMail.Text) & "</emailAdresss>" & _
                    "</userData>" & _
                    "<prgData>"

        'programLicenc összeállítása
        For i = 0 To MainFrm.licenc.Length - 1
            ' Only licence entries whose _prgLicenc still equals "Nincs regisztrálva" add an
            ' escaped apCode element. If no entry matches, prgData stays empty.
            If MainFrm.licenc(i)._prgLicenc = "Nincs regisztrálva" Then
                regDataXML = regDataXML & "<apCode>" & System.Security.SecurityElement.Escape(MainFrm.licenc(i)._prgApCode) & "</apCode>"
            End If
        Next

        ' The closing tags complete the same string that is used both for the checksum and for the
        ' exported file.
        regDataXML = regDataXML & "</prgData>" & "</offlinereg>"

        LogMod.Log("Az XML fájl összeállítása sikerült.", False)

        'beletesszük a req.ini-be
        dlgSave = New SaveFileDialog
        ' OverwritePrompt makes the dialog ask before the user picks an existing file. The later
        ' write uses append False and replaces that file's content.
        With dlgSave
            .DefaultExt = "xml"
            .FileName = "offline_reg.xml"
            .Filter = "XML|*.xml"
            .FilterIndex = 1
            .OverwritePrompt = True

            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Title = "Lanvaria OFFLINE regisztráció"

        End With


        If dlgSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                Dim saveOfflineRegPath As String
                ' After OK, SaveFileDialog.FileName holds a full rooted path, and Path.Combine
                ' returns its second argument when that argument is rooted. The result is
                ' therefore the path the user picked, not a file under Documents.
                saveOfflineRegPath = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, dlgSave.FileName)

                ' req.ini is saved first. The exported file is written only after that save
                ' reports success.
                If saveRequestFile(regDataXML) Then

                    LogMod.Log("A req.ini mentése sikeres volt.", False)
                    ' The XML is passed through asciiCode.getFromText and wrapped in a regData
                    ' element before being written.
                    My.Computer.FileSystem.WriteAllText(saveOfflineRegPath, "<regData>" & asciiCode.getFromText(regDataXML) & "</regData>", False)
                    LogMod.Log("A '" & saveOfflineRegPath & "' fájl elmentve.", False)

                Else
                    LogMod.Log("Hiba! Nem sikerült a 'req.ini' fájl mentése!", False)
                    MsgBox("Hiba! Nem sikerült a 'req.ini' fájl mentése. A regisztráció megszakadt. Vegye fel a kapcsolatot a kiadóval!", MsgBoxStyle.Critical, "Hiba!")
                    ' Exit Sub inside Try still runs the Finally block. That block disposes the
                    ' dialog, re-enables the form and calls Close again.
                    Me.Close()
                    Exit Sub
                End If
                LogMod.Log("Sikeres volt a regisztrációs fájl mentése!" & vbCr & "Kérjük a mentett fájlt: " & dlgSave.FileName, False)
                MsgBox("Sikeres volt a regisztrációs fájl mentése!" & vbCr & "Kérjük a mentett fájlt (" & dlgSave.FileName & ") juttassa el a kiadó reg@kiado.example címére elektronikus levél mellékleteként. Az Ön által megdott e-mail címre hamarosan érkezik majd egy levél, amelynek mellékleteként fog kapni egy XML fájlt. A regisztráció véglegesítéséhez kérjük, ezt fájlt töltse be a 'OFFLINE regisztráció befejezése' menüpont alatt. Köszönjük az együttműködést!", MsgBoxStyle.Information, "Sikeres mentés...")
            Catch x As Exception
                ' Any exception while writing is logged and shown with its message. Finally then
                ' closes the form, so a retry means opening it again.
                LogMod.Log("### HIBA Hiba történt a fájl mentése közben! (" & x.Message & ")", False)
                MsgBox("Hiba történt a fájl mentése közben! (" & x.Message & ")", MsgBoxStyle.Critical, "Sikertelen mentés!")
            Finally
                dlgSave.Dispose()
                dlgSave = Nothing
                Me.Enabled = True
                Me.Close()
            End Try
        Else
            ' Cancelling the save dialog keeps the form open with all its data, so the user can
            ' press the button again.
            LogMod.Log("Mégsem mentette az XML fájlt.", False)
            Me.Enabled = True
        End If
    End Sub

    Private Function emailaddresscheck(ByVal emailaddress As String) As Boolean
        LogMod.Log("emailaddresscheck()", False)
        Dim pattern As String = "^\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*$"
        Dim emailAddressMatch As Match = Regex.Match(emailaddress, pattern)
        If emailAddressMatch.Success Then
            emailaddresscheck = True
        Else
            emailaddresscheck = False
        End If
    End Function

    Private Sub nameOfSchool_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nameOfSchool.TextChanged
        ' Undoes the red marking set by validation as soon as the field is edited. The other
        ' mandatory fields have matching handlers below.
        nameOfSchool.BackColor = Drawing.Color.LightYellow
    End Sub

    Private Sub nameOfWorker_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nameOfWorker.TextChanged
        nameOfWorker.BackColor = Drawing.Color.LightYellow
    End Sub

    Private Sub userName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles userName.TextChanged
        userName.BackColor = Drawing.Color.LightYellow
    End Sub

    ''' <summary>
    ''' Computes a checksum over the XML and writes it as plain decimal text to req.ini in the
    ''' application's startup folder. It returns True on success. The caller writes the exported
    ''' file only when this returns True.
    ''' </summary>
    Private Function saveRequestFile(ByVal xmlStr As String) As Boolean
        Try
            Dim reqIniFileName As String
            LogMod.Log(" saveRequestFile()", False)
            reqIniFileName = Application.StartupPath & "\req.ini"
            Dim checkSum As Long
            checkSum = 0
            ' Mid is 1-based, so i runs from 1 to Length. Each character's Asc code is added: "ab"
            ' gives 97+98=195, and an empty string gives 0. A Long leaves room for the sum over
            ' long strings.
            For i As Integer = 1 To xmlStr.Length
                checkSum = checkSum + Asc(Mid(xmlStr, i, 1))
            Next

            ' Any req.ini left from an earlier attempt is removed before the new checksum is
            ' written.
            If My.Computer.FileSystem.FileExists(reqIniFileName) Then My.Computer.FileSystem.DeleteFile(reqIniFileName)

            My.Computer.FileSystem.WriteAllText(reqIniFileName, checkSum.ToString, False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub eMail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles eMail.TextChanged
        eMail.BackColor = Drawing.Color.LightYellow
    End Sub

    Private Sub BackBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackBtn.Click
        ' Closes without building or saving anything.
        LogMod.Log("A 'Mégsem' gombra kattintott.", False)
        Me.Close()
    End Sub

    Private Sub passWord_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles passWord.TextChanged
        passWord.BackColor = Drawing.Color.LightYellow
    End Sub
End Class
