<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainFrm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.offlineRegBtn2 = New System.Windows.Forms.Button()
        Me.offlineRegBtn = New System.Windows.Forms.Button()
        Me.RegBtn = New System.Windows.Forms.Button()
        Me.PrgList = New System.Windows.Forms.DataGridView()
        Me.materialName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.apCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.licentType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PrgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.offlineRegBtn2)
        Me.GroupBox1.Controls.Add(Me.offlineRegBtn)
        Me.GroupBox1.Controls.Add(Me.RegBtn)
        Me.GroupBox1.Controls.Add(Me.PrgList)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1005, 533)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " A feltelepített programok listája "
        '
        'offlineRegBtn2
        '
        Me.offlineRegBtn2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.offlineRegBtn2.Location = New System.Drawing.Point(684, 490)
        Me.offlineRegBtn2.Name = "offlineRegBtn2"
        Me.offlineRegBtn2.Size = New System.Drawing.Size(315, 31)
        Me.offlineRegBtn2.TabIndex = 3
        Me.offlineRegBtn2.Text = "OFFLINE regisztráció befejezése"
        Me.offlineRegBtn2.UseVisualStyleBackColor = True
        '
        'offlineRegBtn
        '
        Me.offlineRegBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.offlineRegBtn.Location = New System.Drawing.Point(363, 490)
        Me.offlineRegBtn.Name = "offlineRegBtn"
        Me.offlineRegBtn.Size = New System.Drawing.Size(315, 31)
        Me.offlineRegBtn.TabIndex = 2
        Me.offlineRegBtn.Text = "OFFLINE regisztráció indítása"
        Me.offlineRegBtn.UseVisualStyleBackColor = True
        '
        'RegBtn
        '
        Me.RegBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.RegBtn.Location = New System.Drawing.Point(4, 490)
        Me.RegBtn.Name = "RegBtn"
        Me.RegBtn.Size = New System.Drawing.Size(353, 31)
        Me.RegBtn.TabIndex = 1
        Me.RegBtn.Text = "ONLINE regisztráció"
        Me.RegBtn.UseVisualStyleBackColor = True
        '
        'PrgList
        '
        Me.PrgList.AllowUserToAddRows = False
        Me.PrgList.AllowUserToDeleteRows = False
        Me.PrgList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrgList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.materialName, Me.apCode, Me.licentType})
        Me.PrgList.Location = New System.Drawing.Point(3, 20)
        Me.PrgList.MultiSelect = False
        Me.PrgList.Name = "PrgList"
        Me.PrgList.ReadOnly = True
        Me.PrgList.RowTemplate.Height = 24
        Me.PrgList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrgList.Size = New System.Drawing.Size(996, 460)
        Me.PrgList.TabIndex = 0
        '
        'materialName
        '
        Me.materialName.HeaderText = "A tananyag neve"
        Me.materialName.Name = "materialName"
        Me.materialName.ReadOnly = True
        Me.materialName.Width = 456
        '
        'apCode
        '
        Me.apCode.HeaderText = "Kód"
        Me.apCode.Name = "apCode"
        Me.apCode.ReadOnly = True
        Me.apCode.Width = 50
        '
        'licentType
        '
        Me.licentType.HeaderText = "Licenc"
        Me.licentType.Name = "licentType"
        Me.licentType.ReadOnly = True
        Me.licentType.Width = 200
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 548)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(999, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "FIGYELEM! A tananyag kiválasztásához kattintson az egér bal gombjával duplán a kiv" & _
            "álasztott sorra."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1029, 582)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PrgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PrgList As System.Windows.Forms.DataGridView
    Friend WithEvents materialName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents apCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents licentType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RegBtn As System.Windows.Forms.Button
    Friend WithEvents offlineRegBtn As System.Windows.Forms.Button
    Friend WithEvents offlineRegBtn2 As System.Windows.Forms.Button

End Class
