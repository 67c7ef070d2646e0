''' <summary>
''' Shows one registration entry and lets the user delete it, keeping the main window disabled while
''' this window is open. Loading disables MainFrm, while closing re-enables it and gives it focus.
''' Disposal asks MainFrm to refresh its table so a deleted registration drops out of the list. The
''' delete button asks for confirmation, then removes reg.ini, reg.key and reg.dat from the folder
''' that MainFrm resolves from the AP code.
''' </summary>
Public Class SmallForm

    Private Sub SmallForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        'a fő ablak lista nézetének frissítése
        My.Forms.MainFrm.refreshTable()
    End Sub

    Private Sub SmallForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Az ablak bezárása előtt aktiválja a szülő főablakot
        My.Forms.MainFrm.Enabled = True
        ' Select gives focus back to the main window, since it was disabled for as long as this
        ' window was open.
        My.Forms.MainFrm.Select()
    End Sub

    Private Sub SmallForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Deaktiválja a szülő főablakot
        My.Forms.MainFrm.Enabled = False
    End Sub

    Private Sub RegDelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegDelBtn.Click
        Dim mb As Integer = 0
        Dim tananyagkonyvtar As String

        'Ha a szoftver telepítési mappája nem elérhető :
        If licencLabel.Text = "Hiányzó mappa" Then
            MsgBox("FIGYELEM! A program telepítési mappája nem található, ugyanakkor a regisztrációs adatbázisban szerepel a program bejegyzése. Kérje a kiadó segítségét a probléma megoldására!", MsgBoxStyle.Critical, "Hiba!")
            'ablak bezárása
            Me.Close()
            ' Leaving here is needed so that no registration path is built and nothing is deleted
            ' after the window closes.
            Exit Sub
        End If

        ' For example, if MainFrm returns "C:\Mat" for this code, the files are looked for in
        ' "C:\Mat\reg\".
        tananyagkonyvtar = My.Forms.MainFrm.getRegPathFromAp(apCodeLabel.Text) & "\" & "reg" & "\"

        'Megerősítés kérése a felhasználótól
        mb = MsgBox("Valóban szeretné törölni a '" & "AP" & apCodeLabel.Text & "' kódú '" & materialLabel.Text & "' nevű tananyag regisztrációját? FIGYELEM! A programot újra kell majd regisztrálni a működéshez!", MsgBoxStyle.YesNo, "Törlés megerősítése...")
        ' Any answer but Yes leaves the files and this window untouched.
        If mb = MsgBoxResult.Yes Then
            LogMod.Log("A felhasználó törli a " & apCodeLabel.Text & " anyag regisztrációját:", False)

            'Az ini állomány törlése...
            If My.Computer.FileSystem.FileExists(tananyagkonyvtar & "reg.ini") Then
                LogMod.Log("Törölve: " & tananyagkonyvtar & "reg.ini", False)
                ' Each file is deleted only if it exists, and a missing one is skipped without a
                ' message, so a partly removed registration can still be cleared.
                My.Computer.FileSystem.DeleteFile(tananyagkonyvtar & "reg.ini")
            End If

            'A kulcsfájl törlése...
            If My.Computer.FileSystem.FileExists(tananyagkonyvtar & "reg.key") Then
                LogMod.Log("Törölve: " & tananyagkonyvtar & "reg.key", False)
                My.Computer.FileSystem.DeleteFile(tananyagkonyvtar & "reg.key")
            End If

            'A DAT fájl törlése...
            If My.Computer.FileSystem.FileExists(tananyagkonyvtar & "reg.dat") Then
                LogMod.Log("Törölve: " & tananyagkonyvtar & "reg.dat", False)
                My.Computer.FileSystem.DeleteFile(tananyagkonyvtar & "reg.dat")
            End If
            ' The success message appears even when none of the three files existed.
            MsgBox("A regisztráció térlése sikeres volt!", MsgBoxStyle.Information, "Sikeres törlés...")
            Me.Close()
        End If
    End Sub
End Class
