<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class offlineRegForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(offlineRegForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BackBtn = New System.Windows.Forms.Button
        Me.ForwardBtn = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.eMail = New System.Windows.Forms.TextBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.userName = New System.Windows.Forms.TextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.passWord = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.telefonOfWorker = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.positionOfWorker = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.nameOfWorker = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.nameOfSchool = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BackBtn)
        Me.GroupBox1.Controls.Add(Me.ForwardBtn)
        Me.GroupBox1.Controls.Add(Me.GroupBox8)
        Me.GroupBox1.Controls.Add(Me.GroupBox7)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(640, 339)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Az ön elérhetőségi adatai  "
        '
        'BackBtn
        '
        Me.BackBtn.Location = New System.Drawing.Point(372, 277)
        Me.BackBtn.Name = "BackBtn"
        Me.BackBtn.Size = New System.Drawing.Size(126, 46)
        Me.BackBtn.TabIndex = 11
        Me.BackBtn.Text = "<< Mégsem"
        Me.BackBtn.UseVisualStyleBackColor = True
        '
        'ForwardBtn
        '
        Me.ForwardBtn.Location = New System.Drawing.Point(504, 277)
        Me.ForwardBtn.Name = "ForwardBtn"
        Me.ForwardBtn.Size = New System.Drawing.Size(130, 47)
        Me.ForwardBtn.TabIndex = 10
        Me.ForwardBtn.Text = "Tovább >>"
        Me.ForwardBtn.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.eMail)
        Me.GroupBox8.Location = New System.Drawing.Point(330, 213)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(304, 58)
        Me.GroupBox8.TabIndex = 9
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "e-mail cím (kötelező adat)"
        '
        'eMail
        '
        Me.eMail.BackColor = System.Drawing.Color.LightYellow
        Me.eMail.Location = New System.Drawing.Point(12, 21)
        Me.eMail.MaxLength = 25
        Me.eMail.Name = "eMail"
        Me.eMail.Size = New System.Drawing.Size(274, 22)
        Me.eMail.TabIndex = 6
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.userName)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 149)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(318, 58)
        Me.GroupBox7.TabIndex = 3
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "felhasználói név (kötelező adat) "
        '
        'userName
        '
        Me.userName.BackColor = System.Drawing.Color.LightYellow
        Me.userName.Location = New System.Drawing.Point(12, 21)
        Me.userName.MaxLength = 23
        Me.userName.Name = "userName"
        Me.userName.Size = New System.Drawing.Size(292, 22)
        Me.userName.TabIndex = 5
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.passWord)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 213)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(318, 58)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "jelszó (kötelező adat)"
        '
        'passWord
        '
        Me.passWord.BackColor = System.Drawing.Color.LightYellow
        Me.passWord.Location = New System.Drawing.Point(12, 21)
        Me.passWord.MaxLength = 25
        Me.passWord.Name = "passWord"
        Me.passWord.Size = New System.Drawing.Size(292, 22)
        Me.passWord.TabIndex = 6
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.telefonOfWorker)
        Me.GroupBox5.Location = New System.Drawing.Point(330, 149)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(304, 58)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "telefon (opcionális adat)"
        '
        'telefonOfWorker
        '
        Me.telefonOfWorker.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.telefonOfWorker.Location = New System.Drawing.Point(12, 21)
        Me.telefonOfWorker.MaxLength = 25
        Me.telefonOfWorker.Name = "telefonOfWorker"
        Me.telefonOfWorker.Size = New System.Drawing.Size(274, 22)
        Me.telefonOfWorker.TabIndex = 4
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.positionOfWorker)
        Me.GroupBox4.Location = New System.Drawing.Point(330, 85)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(304, 58)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "beosztás (opcionális adat) "
        '
        'positionOfWorker
        '
        Me.positionOfWorker.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.positionOfWorker.Location = New System.Drawing.Point(12, 21)
        Me.positionOfWorker.MaxLength = 23
        Me.positionOfWorker.Name = "positionOfWorker"
        Me.positionOfWorker.Size = New System.Drawing.Size(274, 22)
        Me.positionOfWorker.TabIndex = 3
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.nameOfWorker)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 85)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(318, 58)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "név (kötelező adat)"
        '
        'nameOfWorker
        '
        Me.nameOfWorker.BackColor = System.Drawing.Color.LightYellow
        Me.nameOfWorker.Location = New System.Drawing.Point(12, 21)
        Me.nameOfWorker.MaxLength = 25
        Me.nameOfWorker.Name = "nameOfWorker"
        Me.nameOfWorker.Size = New System.Drawing.Size(292, 22)
        Me.nameOfWorker.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.nameOfSchool)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(628, 58)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Az intézmény neve (kötelező megadni)"
        '
        'nameOfSchool
        '
        Me.nameOfSchool.BackColor = System.Drawing.Color.LightYellow
        Me.nameOfSchool.Location = New System.Drawing.Point(12, 20)
        Me.nameOfSchool.MaxLength = 52
        Me.nameOfSchool.Name = "nameOfSchool"
        Me.nameOfSchool.Size = New System.Drawing.Size(598, 22)
        Me.nameOfSchool.TabIndex = 1
        '
        'offlineRegForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(664, 366)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "offlineRegForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lanvaria OFFLINE regisztráció"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents nameOfSchool As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nameOfWorker As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents positionOfWorker As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents userName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents passWord As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents telefonOfWorker As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents eMail As System.Windows.Forms.TextBox
    Friend WithEvents BackBtn As System.Windows.Forms.Button
    Friend WithEvents ForwardBtn As System.Windows.Forms.Button
End Class
