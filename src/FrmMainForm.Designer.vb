<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMainForm))
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.pnlDesk = New System.Windows.Forms.Panel()
        Me.Ph4Panel = New System.Windows.Forms.Panel()
        Me.Ph4Caption = New System.Windows.Forms.Label()
        Me.Ph2Panel = New System.Windows.Forms.Panel()
        Me.Ph2FolderEdit = New System.Windows.Forms.Label()
        Me.Ph2FindButton = New System.Windows.Forms.Button()
        Me.Ph2Caption = New System.Windows.Forms.Label()
        Me.Ph2FolderFolderLbl = New System.Windows.Forms.Label()
        Me.Ph1Panel = New System.Windows.Forms.Panel()
        Me.Ph1Progress = New System.Windows.Forms.ProgressBar()
        Me.Ph1CaptionLbl = New System.Windows.Forms.Label()
        Me.Ph3Panel = New System.Windows.Forms.Panel()
        Me.Ph3DesktopLinkCheck = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Ph3CaptionLbl = New System.Windows.Forms.Label()
        Me.Ph3AppCisnikCheck = New System.Windows.Forms.CheckBox()
        Me.Ph3AppManagerCheck = New System.Windows.Forms.CheckBox()
        Me.Ph3Progress = New System.Windows.Forms.ProgressBar()
        Me.Ph3StateLabel = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.MainVersionLabel = New System.Windows.Forms.Label()
        Me.pnlDesk.SuspendLayout()
        Me.Ph4Panel.SuspendLayout()
        Me.Ph2Panel.SuspendLayout()
        Me.Ph1Panel.SuspendLayout()
        Me.Ph3Panel.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.Color.Orange
        Me.btnNext.FlatAppearance.BorderSize = 0
        Me.btnNext.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Location = New System.Drawing.Point(353, 5)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(101, 30)
        Me.btnNext.TabIndex = 6
        Me.btnNext.Text = "Dále >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.BackColor = System.Drawing.Color.Orange
        Me.btnQuit.FlatAppearance.BorderSize = 0
        Me.btnQuit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnQuit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnQuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnQuit.Location = New System.Drawing.Point(246, 5)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(101, 30)
        Me.btnQuit.TabIndex = 7
        Me.btnQuit.Text = "Konec"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'pnlDesk
        '
        Me.pnlDesk.Controls.Add(Me.Ph4Panel)
        Me.pnlDesk.Controls.Add(Me.Ph2Panel)
        Me.pnlDesk.Controls.Add(Me.Ph1Panel)
        Me.pnlDesk.Controls.Add(Me.Ph3Panel)
        Me.pnlDesk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDesk.Location = New System.Drawing.Point(0, 0)
        Me.pnlDesk.Name = "pnlDesk"
        Me.pnlDesk.Size = New System.Drawing.Size(469, 256)
        Me.pnlDesk.TabIndex = 9
        '
        'Ph4Panel
        '
        Me.Ph4Panel.Controls.Add(Me.Ph4Caption)
        Me.Ph4Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ph4Panel.Location = New System.Drawing.Point(0, 0)
        Me.Ph4Panel.Name = "Ph4Panel"
        Me.Ph4Panel.Size = New System.Drawing.Size(469, 256)
        Me.Ph4Panel.TabIndex = 15
        Me.Ph4Panel.Tag = "4"
        Me.Ph4Panel.Visible = False
        '
        'Ph4Caption
        '
        Me.Ph4Caption.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Ph4Caption.Location = New System.Drawing.Point(3, 87)
        Me.Ph4Caption.Name = "Ph4Caption"
        Me.Ph4Caption.Size = New System.Drawing.Size(463, 24)
        Me.Ph4Caption.TabIndex = 9
        Me.Ph4Caption.Text = "Instalace proběhla úspěšně"
        Me.Ph4Caption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ph2Panel
        '
        Me.Ph2Panel.Controls.Add(Me.Ph2FolderEdit)
        Me.Ph2Panel.Controls.Add(Me.Ph2FindButton)
        Me.Ph2Panel.Controls.Add(Me.Ph2Caption)
        Me.Ph2Panel.Controls.Add(Me.Ph2FolderFolderLbl)
        Me.Ph2Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ph2Panel.Location = New System.Drawing.Point(0, 0)
        Me.Ph2Panel.Name = "Ph2Panel"
        Me.Ph2Panel.Size = New System.Drawing.Size(469, 256)
        Me.Ph2Panel.TabIndex = 2
        Me.Ph2Panel.Tag = "2"
        Me.Ph2Panel.Visible = False
        '
        'Ph2FolderEdit
        '
        Me.Ph2FolderEdit.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Ph2FolderEdit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Ph2FolderEdit.Location = New System.Drawing.Point(93, 58)
        Me.Ph2FolderEdit.Name = "Ph2FolderEdit"
        Me.Ph2FolderEdit.Size = New System.Drawing.Size(361, 23)
        Me.Ph2FolderEdit.TabIndex = 14
        Me.Ph2FolderEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ph2FindButton
        '
        Me.Ph2FindButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ph2FindButton.BackColor = System.Drawing.Color.Orange
        Me.Ph2FindButton.FlatAppearance.BorderSize = 0
        Me.Ph2FindButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Ph2FindButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Ph2FindButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ph2FindButton.Location = New System.Drawing.Point(353, 87)
        Me.Ph2FindButton.Name = "Ph2FindButton"
        Me.Ph2FindButton.Size = New System.Drawing.Size(101, 30)
        Me.Ph2FindButton.TabIndex = 13
        Me.Ph2FindButton.Text = "Vybrat adresář..."
        Me.Ph2FindButton.UseVisualStyleBackColor = False
        '
        'Ph2Caption
        '
        Me.Ph2Caption.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Ph2Caption.Location = New System.Drawing.Point(13, 18)
        Me.Ph2Caption.Name = "Ph2Caption"
        Me.Ph2Caption.Size = New System.Drawing.Size(124, 24)
        Me.Ph2Caption.TabIndex = 9
        Me.Ph2Caption.Text = "Výchozí adresář"
        Me.Ph2Caption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ph2FolderFolderLbl
        '
        Me.Ph2FolderFolderLbl.AutoSize = True
        Me.Ph2FolderFolderLbl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Ph2FolderFolderLbl.Location = New System.Drawing.Point(30, 62)
        Me.Ph2FolderFolderLbl.Name = "Ph2FolderFolderLbl"
        Me.Ph2FolderFolderLbl.Size = New System.Drawing.Size(57, 15)
        Me.Ph2FolderFolderLbl.TabIndex = 10
        Me.Ph2FolderFolderLbl.Text = "Umístění:"
        '
        'Ph1Panel
        '
        Me.Ph1Panel.Controls.Add(Me.Ph1Progress)
        Me.Ph1Panel.Controls.Add(Me.Ph1CaptionLbl)
        Me.Ph1Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ph1Panel.Location = New System.Drawing.Point(0, 0)
        Me.Ph1Panel.Name = "Ph1Panel"
        Me.Ph1Panel.Size = New System.Drawing.Size(469, 256)
        Me.Ph1Panel.TabIndex = 9
        Me.Ph1Panel.Tag = "1"
        Me.Ph1Panel.Visible = False
        '
        'Ph1Progress
        '
        Me.Ph1Progress.Location = New System.Drawing.Point(85, 121)
        Me.Ph1Progress.MarqueeAnimationSpeed = 20
        Me.Ph1Progress.Name = "Ph1Progress"
        Me.Ph1Progress.Size = New System.Drawing.Size(300, 6)
        Me.Ph1Progress.TabIndex = 1
        '
        'Ph1CaptionLbl
        '
        Me.Ph1CaptionLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ph1CaptionLbl.Location = New System.Drawing.Point(0, 87)
        Me.Ph1CaptionLbl.Name = "Ph1CaptionLbl"
        Me.Ph1CaptionLbl.Size = New System.Drawing.Size(469, 23)
        Me.Ph1CaptionLbl.TabIndex = 0
        Me.Ph1CaptionLbl.Text = "Hledá se aktualizace instalační služby..."
        Me.Ph1CaptionLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ph3Panel
        '
        Me.Ph3Panel.Controls.Add(Me.Ph3DesktopLinkCheck)
        Me.Ph3Panel.Controls.Add(Me.Label2)
        Me.Ph3Panel.Controls.Add(Me.Ph3CaptionLbl)
        Me.Ph3Panel.Controls.Add(Me.Ph3AppCisnikCheck)
        Me.Ph3Panel.Controls.Add(Me.Ph3AppManagerCheck)
        Me.Ph3Panel.Controls.Add(Me.Ph3Progress)
        Me.Ph3Panel.Controls.Add(Me.Ph3StateLabel)
        Me.Ph3Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ph3Panel.Location = New System.Drawing.Point(0, 0)
        Me.Ph3Panel.Name = "Ph3Panel"
        Me.Ph3Panel.Size = New System.Drawing.Size(469, 256)
        Me.Ph3Panel.TabIndex = 15
        Me.Ph3Panel.Tag = "3"
        Me.Ph3Panel.Visible = False
        '
        'Ph3DesktopLinkCheck
        '
        Me.Ph3DesktopLinkCheck.AutoSize = True
        Me.Ph3DesktopLinkCheck.Location = New System.Drawing.Point(42, 161)
        Me.Ph3DesktopLinkCheck.Name = "Ph3DesktopLinkCheck"
        Me.Ph3DesktopLinkCheck.Size = New System.Drawing.Size(163, 19)
        Me.Ph3DesktopLinkCheck.TabIndex = 12
        Me.Ph3DesktopLinkCheck.Text = "Vytvořit zástupce na ploše"
        Me.Ph3DesktopLinkCheck.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 24)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Ostatní"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ph3CaptionLbl
        '
        Me.Ph3CaptionLbl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Ph3CaptionLbl.Location = New System.Drawing.Point(13, 18)
        Me.Ph3CaptionLbl.Name = "Ph3CaptionLbl"
        Me.Ph3CaptionLbl.Size = New System.Drawing.Size(124, 24)
        Me.Ph3CaptionLbl.TabIndex = 10
        Me.Ph3CaptionLbl.Text = "Instalované aplikace"
        Me.Ph3CaptionLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ph3AppCisnikCheck
        '
        Me.Ph3AppCisnikCheck.AutoSize = True
        Me.Ph3AppCisnikCheck.Location = New System.Drawing.Point(42, 74)
        Me.Ph3AppCisnikCheck.Name = "Ph3AppCisnikCheck"
        Me.Ph3AppCisnikCheck.Size = New System.Drawing.Size(244, 19)
        Me.Ph3AppCisnikCheck.TabIndex = 3
        Me.Ph3AppCisnikCheck.Text = "Číšník - Aplikace pro objednávky a platby"
        Me.Ph3AppCisnikCheck.UseVisualStyleBackColor = True
        '
        'Ph3AppManagerCheck
        '
        Me.Ph3AppManagerCheck.AutoSize = True
        Me.Ph3AppManagerCheck.Location = New System.Drawing.Point(42, 48)
        Me.Ph3AppManagerCheck.Name = "Ph3AppManagerCheck"
        Me.Ph3AppManagerCheck.Size = New System.Drawing.Size(240, 19)
        Me.Ph3AppManagerCheck.TabIndex = 2
        Me.Ph3AppManagerCheck.Text = "Manager - Aplikace pro správu pokladny"
        Me.Ph3AppManagerCheck.UseVisualStyleBackColor = True
        '
        'Ph3Progress
        '
        Me.Ph3Progress.Location = New System.Drawing.Point(85, 237)
        Me.Ph3Progress.MarqueeAnimationSpeed = 20
        Me.Ph3Progress.Name = "Ph3Progress"
        Me.Ph3Progress.Size = New System.Drawing.Size(300, 6)
        Me.Ph3Progress.TabIndex = 1
        '
        'Ph3StateLabel
        '
        Me.Ph3StateLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ph3StateLabel.Location = New System.Drawing.Point(0, 210)
        Me.Ph3StateLabel.Name = "Ph3StateLabel"
        Me.Ph3StateLabel.Size = New System.Drawing.Size(469, 22)
        Me.Ph3StateLabel.TabIndex = 0
        Me.Ph3StateLabel.Text = "Čeká se na spuštění instalace"
        Me.Ph3StateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Menu
        Me.pnlButtons.Controls.Add(Me.MainVersionLabel)
        Me.pnlButtons.Controls.Add(Me.btnNext)
        Me.pnlButtons.Controls.Add(Me.btnQuit)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 256)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(469, 49)
        Me.pnlButtons.TabIndex = 10
        '
        'MainVersionLabel
        '
        Me.MainVersionLabel.AutoSize = True
        Me.MainVersionLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.MainVersionLabel.Location = New System.Drawing.Point(13, 16)
        Me.MainVersionLabel.Name = "MainVersionLabel"
        Me.MainVersionLabel.Size = New System.Drawing.Size(16, 15)
        Me.MainVersionLabel.TabIndex = 8
        Me.MainVersionLabel.Text = "..."
        '
        'FrmMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(469, 305)
        Me.Controls.Add(Me.pnlDesk)
        Me.Controls.Add(Me.pnlButtons)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmMainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pokladna - Instalace"
        Me.pnlDesk.ResumeLayout(False)
        Me.Ph4Panel.ResumeLayout(False)
        Me.Ph2Panel.ResumeLayout(False)
        Me.Ph2Panel.PerformLayout()
        Me.Ph1Panel.ResumeLayout(False)
        Me.Ph3Panel.ResumeLayout(False)
        Me.Ph3Panel.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnNext As Button
    Friend WithEvents btnQuit As Button
    Friend WithEvents pnlDesk As Panel
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents Ph1Panel As Panel
    Friend WithEvents Ph1CaptionLbl As Label
    Friend WithEvents Ph1Progress As ProgressBar
    Friend WithEvents MainVersionLabel As Label
    Friend WithEvents Ph2Panel As Panel
    Friend WithEvents Ph2Caption As Label
    Friend WithEvents Ph2FolderFolderLbl As Label
    Friend WithEvents Ph2FindButton As Button
    Friend WithEvents Ph2FolderEdit As Label
    Friend WithEvents Ph3Panel As Panel
    Friend WithEvents Ph3Progress As ProgressBar
    Friend WithEvents Ph3StateLabel As Label
    Friend WithEvents Ph3AppCisnikCheck As CheckBox
    Friend WithEvents Ph3AppManagerCheck As CheckBox
    Friend WithEvents Ph3CaptionLbl As Label
    Friend WithEvents Ph3DesktopLinkCheck As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Ph4Panel As Panel
    Friend WithEvents Ph4Caption As Label
End Class
