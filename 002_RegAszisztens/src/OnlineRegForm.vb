''' <summary>
''' Form that runs one online registration pass over the entries of MainFrm.licenc after it loads.
''' The Load handler arms a one-second timer, and its first tick walks every entry, sending each one
''' marked "Nincs regisztrálva" to OnlineReg.onlineRegInDb with the stored user name and password.
''' Labels and the progress bar show the current entry. A failed call clears
''' OnlineReg.regStateAfterReg, which picks the closing message, and may ask the user whether to go
''' on. On disposal the form re-enables MainFrm, clears its login flag and refreshes its table.
''' </summary>
Public Class OnlineRegForm

  Private Sub OnlineRegForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    MainFrm.Enabled = True
    MainFrm.Select()
    MainFrm.loggedIn = False
    MainFrm.refreshTable()
  End Sub

  ' Timer tickintervalluma 1 sec
  Private Sub OnlineRegForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' The work runs from the timer tick rather than in Load, so it starts only after loading has
    ' finished.
    Timer1.Interval = 1000 ' 1 sec
    Timer1.Enabled = True
  End Sub

  '=========================================================================
  ' Online regisztráció =====================================================
  Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    Try
      LogMod.Log("### Elkezdődött az ONLINE regisztrációs folyamat. ###", False)
      Cursor.Current = Cursors.WaitCursor

      ' The timer is stopped first because MsgBox runs a modal message loop, and a running timer
      ' would fire this handler again mid-pass.
      Timer1.Stop()
      Timer1.Enabled = False
      ProgressBar1.Minimum = 0
      ' Value is set to i + 1 below, so it reaches exactly Maximum on the last entry; with no
      ' entries the loop is skipped.
      ProgressBar1.Maximum = MainFrm.licenc.Length
      ProgressBar1.Value = 0

      LogMod.Log("A telepített programok száma: " + MainFrm.licenc.Length.ToString(), False)

      Dim regCounter As Integer = 0
      Dim i As Integer

      For i = 0 To MainFrm.licenc.Length - 1
        apCodeLabel.Text = MainFrm.licenc(i)._prgApCode
        materialNameLabel.Text = MainFrm.licenc(i)._prgName
        ProcessGroup.Text = " " + (i + 1).ToString + "/" + MainFrm.licenc.Length.ToString + " "
        ProgressBar1.Value = i + 1
        ProgressBar1.Update()

        If MainFrm.licenc(i)._prgLicenc = "Nincs regisztrálva" Then
          LogMod.Log("Az AP kód: " + MainFrm.licenc(i)._prgApCode, False)
          regCounter += 1

          ' The label set above supplies the AP code for this call.
          Dim sucessReg As Boolean = OnlineReg.onlineRegInDb(OnlineReg.loggedUserName, OnlineReg.loggedUserPw, apCodeLabel.Text)
          If sucessReg = False Then
            LogMod.Log("Nem sikerült a reg. (A sucessReg() fgv. FALSE értéket adott vissza)", False)

            OnlineReg.regStateAfterReg = False

            ' The prompt appears only while unregistered entries remain: with countOfReg 3, a
            ' failure on the third one gives regCounter 3 and no prompt.
            If regCounter < MainFrm.countOfReg Then
              Dim msg As Integer = MsgBox("Szeretné folytatni a regisztrációt?", MsgBoxStyle.YesNo, "Figyelem!")

              ' Any answer but Yes ends the loop.
              If msg <> MsgBoxResult.Yes Then ' Ha a user nem választotta az Igen gombot...
                LogMod.Log("A user megszakította a regisztrációs folyamatot.", False)
                MainFrm.loggedIn = False
                Exit For
              End If

            End If
          Else
            LogMod.Log("A reg. sikeres volt. (A sucessReg() fgv. TRUE értéket adott vissza)", False)
          End If

        End If

      Next i
      Cursor.Current = Cursors.Default

      ' This loop only ever clears the flag, so it stays true here only if it was already true
      ' before the loop started.
      If OnlineReg.regStateAfterReg Then
        LogMod.Log("Minden program reg. sikeres volt.", False)
        MsgBox("A program(ok) regisztrációja sikeresen befejeződött.", MsgBoxStyle.Information, "Sikeres regisztráció")
      Else
        LogMod.Log("FIGYELEM! Nem minden reg. járt sikerrel!", False)
        MsgBox("Egyes program(ok) regisztrációja nem volt sikeres!", MsgBoxStyle.Information, "Figyelem!")
      End If

      Me.Close()

    Catch ex As Exception
      Cursor.Current = Cursors.Default
      LogMod.Log("### HIBA A program(ok) regisztrációja során hiba lépett fel. A hibaüzenet: " + ex.Message, False)
      MsgBox("A program(ok) regisztrációja során hiba lépett fel. A hibaüzenet: " + ex.Message, MsgBoxStyle.Critical, "Sikertelen regisztráció...")
      MainFrm.loggedIn = False
      Me.Close()
    End Try

  End Sub

End Class
