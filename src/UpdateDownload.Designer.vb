Partial Class UpdateDownload
    Inherits System.Windows.Forms.Form

    'vyžadováno Windows Form Designerem
    'Upravovat lze v něm, nebo použijte editor kódu.
    Friend WithEvents lblHeader As Label
    Friend WithEvents lblInfo As Label
    Friend WithEvents pb As ProgressBar
    Friend WithEvents btnRun As Button
    Friend WithEvents cboConfigs As ComboBox
    Friend WithEvents chckManager As CheckBox
    Friend WithEvents chckCisnik As CheckBox

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateDownload))
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.cboConfigs = New System.Windows.Forms.ComboBox()
        Me.chckManager = New System.Windows.Forms.CheckBox()
        Me.chckCisnik = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(165, 8)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(88, 21)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Aktualizace"
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(15, 145)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(386, 70)
        Me.lblInfo.TabIndex = 4
        Me.lblInfo.Text = "Inicializace"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pb
        '
        Me.pb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb.Location = New System.Drawing.Point(15, 218)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(386, 10)
        Me.pb.TabIndex = 6
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(169, 252)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(84, 32)
        Me.btnRun.TabIndex = 7
        Me.btnRun.Text = "Spustit"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'cboConfigs
        '
        Me.cboConfigs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfigs.FormattingEnabled = True
        Me.cboConfigs.Location = New System.Drawing.Point(120, 34)
        Me.cboConfigs.Name = "cboConfigs"
        Me.cboConfigs.Size = New System.Drawing.Size(186, 23)
        Me.cboConfigs.TabIndex = 8
        '
        'chckManager
        '
        Me.chckManager.AutoSize = True
        Me.chckManager.Checked = True
        Me.chckManager.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chckManager.Location = New System.Drawing.Point(120, 74)
        Me.chckManager.Name = "chckManager"
        Me.chckManager.Size = New System.Drawing.Size(187, 19)
        Me.chckManager.TabIndex = 9
        Me.chckManager.Text = "Vytvořit zástupce pro Manager"
        Me.chckManager.UseVisualStyleBackColor = True
        '
        'chckCisnik
        '
        Me.chckCisnik.AutoSize = True
        Me.chckCisnik.Checked = True
        Me.chckCisnik.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chckCisnik.Location = New System.Drawing.Point(120, 99)
        Me.chckCisnik.Name = "chckCisnik"
        Me.chckCisnik.Size = New System.Drawing.Size(172, 19)
        Me.chckCisnik.TabIndex = 10
        Me.chckCisnik.Text = "Vytvořit zástupce pro Číšník"
        Me.chckCisnik.UseVisualStyleBackColor = True
        '
        'UpdateDownload
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(410, 296)
        Me.Controls.Add(Me.chckCisnik)
        Me.Controls.Add(Me.chckManager)
        Me.Controls.Add(Me.cboConfigs)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "UpdateDownload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pokladna - Instalace a aktualizace"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
