' A login dialog that checks a username and password before the online registration form opens.
' Load disables MainFrm while the dialog is up. OK rejects blank fields, then calls chkUserAndPw
' and records the outcome in MainFrm.loggedIn, plus the credentials on success. When the form is
' disposed, its handler reads loggedIn to either re-enable MainFrm or show OnlineRegForm.
Imports RegAszisztens.LogMod
Imports RegAszisztens.OnlineReg
Imports RegAszisztens.OnlineRegForm
Imports RegAszisztens.MainFrm


Public Class LoginForm1

     Private Sub OK_Click( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles OK.Click
          ' These three checks cover every combination of blank fields, so the credential check
          ' runs only when both are filled.
          If UsernameTextBox.Text = "" And Not PasswordTextBox.Text = "" Then
               Log("Nem adott meg felhasználó nevet!")
               MsgBox("Nem adott meg felhasználó nevet!", MsgBoxStyle.Critical, "Hiányos adat...")
               UsernameTextBox.Select()
          ElseIf Not UsernameTextBox.Text = "" And PasswordTextBox.Text = "" Then
               Log("Nem adott meg jelszót!")
               MsgBox("Nem adott meg jelszót!", MsgBoxStyle.Critical, "Hiányos adat...")
               PasswordTextBox.Select()
          ElseIf UsernameTextBox.Text = "" And PasswordTextBox.Text = "" Then
               Log("Nem adott meg felhasználó nevet és jelszót!")
               MsgBox("Nem adott meg felhasználó nevet és jelszót!", MsgBoxStyle.Critical, "Hiányos adatok...")
               UsernameTextBox.Select()
          Else
               Dim chkSuccess As Integer
               chkSuccess = chkUserAndPw(UsernameTextBox.Text, PasswordTextBox.Text)
               If chkSuccess = 0 Then
                    Log("Nem sikerült a bejelentkezés a megadott felhasználó név és jelszó párossal!")
                    MsgBox("Nem sikerült a bejelentkezés a megadott felhasználó név és jelszó párossal!", MsgBoxStyle.Critical, "Sikertelen bejelentkezés!")
                    MainFrm.loggedIn = False
                    UsernameTextBox.Text = ""
                    PasswordTextBox.Text = ""
               ElseIf chkSuccess = 2 Then
                    MainFrm.loggedIn = False
                    UsernameTextBox.Text = ""
                    PasswordTextBox.Text = ""
               Else
                    Log("Sikeres bejelentkezés!")
                    MsgBox("Sikeres bejelentkezés!", MsgBoxStyle.Information, "Sikeres azonosítás...")
                    ' The Disposed handler reads this flag to decide which form to show next.
                    MainFrm.loggedIn = True
                    loggedUserName = UsernameTextBox.Text
                    loggedUserPw = PasswordTextBox.Text
                    Me.Close()
               End If

          End If
     End Sub

     Private Sub Cancel_Click( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles Cancel.Click
          Log("Mégsem gomb")
          Me.Close()
     End Sub

     Private Sub LoginForm1_Disposed( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles Me.Disposed
          ' When loggedIn is False, MainFrm is re-enabled here, undoing the Load handler;
          ' otherwise it stays disabled while OnlineRegForm is shown.
          If MainFrm.loggedIn = False Then
               Log("A user nincs bejelentkezve.")
               MainFrm.Select()
               MainFrm.Enabled = True
          Else
               Log("A user be van jelentkezve.")
               OnlineRegForm.Visible = True
               OnlineRegForm.Select()
          End If
     End Sub

     Private Sub LoginForm1_Load( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles MyBase.Load
          ' Disabled so the main window cannot be used while logging in; only the False branch of
          ' the Disposed handler re-enables it.
          MainFrm.Enabled = False
     End Sub

End Class
