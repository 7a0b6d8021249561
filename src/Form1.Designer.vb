<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.HpBios = New System.Windows.Forms.GroupBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.HpBiosSelection = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.HPAuto = New System.Windows.Forms.RadioButton()
        Me.HpManual = New System.Windows.Forms.RadioButton()
        Me.ecHpbtn = New System.Windows.Forms.RadioButton()
        Me.HPOldBios = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.MakeHpBios = New System.Windows.Forms.Button()
        Me.ProgressBar5 = New System.Windows.Forms.ProgressBar()
        Me.hpBiosSelectBtn = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SideAds = New System.Windows.Forms.PictureBox()
        Me.HpBios.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.SideAds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HpBios
        '
        Me.HpBios.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.HpBios.Controls.Add(Me.Panel5)
        Me.HpBios.Controls.Add(Me.GroupBox4)
        Me.HpBios.Controls.Add(Me.HPOldBios)
        Me.HpBios.Controls.Add(Me.GroupBox3)
        Me.HpBios.Controls.Add(Me.MakeHpBios)
        Me.HpBios.Controls.Add(Me.ProgressBar5)
        Me.HpBios.Controls.Add(Me.hpBiosSelectBtn)
        Me.HpBios.Location = New System.Drawing.Point(219, 6)
        Me.HpBios.Name = "HpBios"
        Me.HpBios.Size = New System.Drawing.Size(624, 400)
        Me.HpBios.TabIndex = 5
        Me.HpBios.TabStop = False
        Me.HpBios.Text = "Hp Bios Editor"
        '
        'Panel5
        '
        Me.Panel5.AutoScroll = True
        Me.Panel5.Controls.Add(Me.HpBiosSelection)
        Me.Panel5.Location = New System.Drawing.Point(6, 98)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(200, 228)
        Me.Panel5.TabIndex = 0
        '
        'HpBiosSelection
        '
        Me.HpBiosSelection.AutoSize = True
        Me.HpBiosSelection.Location = New System.Drawing.Point(3, 3)
        Me.HpBiosSelection.Name = "HpBiosSelection"
        Me.HpBiosSelection.Size = New System.Drawing.Size(194, 222)
        Me.HpBiosSelection.TabIndex = 3
        Me.HpBiosSelection.TabStop = False
        Me.HpBiosSelection.Text = "Bios Selection"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.HPAuto)
        Me.GroupBox4.Controls.Add(Me.HpManual)
        Me.GroupBox4.Controls.Add(Me.ecHpbtn)
        Me.GroupBox4.Location = New System.Drawing.Point(213, 161)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(103, 96)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Details"
        '
        'HPAuto
        '
        Me.HPAuto.AutoSize = True
        Me.HPAuto.Checked = True
        Me.HPAuto.Location = New System.Drawing.Point(8, 19)
        Me.HPAuto.Name = "HPAuto"
        Me.HPAuto.Size = New System.Drawing.Size(47, 17)
        Me.HPAuto.TabIndex = 6
        Me.HPAuto.TabStop = True
        Me.HPAuto.Text = "Auto"
        Me.HPAuto.UseVisualStyleBackColor = True
        '
        'HpManual
        '
        Me.HpManual.AutoSize = True
        Me.HpManual.Location = New System.Drawing.Point(8, 42)
        Me.HpManual.Name = "HpManual"
        Me.HpManual.Size = New System.Drawing.Size(60, 17)
        Me.HpManual.TabIndex = 7
        Me.HpManual.Text = "Manual"
        Me.HpManual.UseVisualStyleBackColor = True
        '
        'ecHpbtn
        '
        Me.ecHpbtn.AutoSize = True
        Me.ecHpbtn.Location = New System.Drawing.Point(9, 65)
        Me.ecHpbtn.Name = "ecHpbtn"
        Me.ecHpbtn.Size = New System.Drawing.Size(62, 17)
        Me.ecHpbtn.TabIndex = 8
        Me.ecHpbtn.Text = "EC Bios"
        Me.ecHpbtn.UseVisualStyleBackColor = True
        '
        'HPOldBios
        '
        Me.HPOldBios.Enabled = False
        Me.HPOldBios.Location = New System.Drawing.Point(212, 98)
        Me.HPOldBios.Name = "HPOldBios"
        Me.HPOldBios.Size = New System.Drawing.Size(401, 57)
        Me.HPOldBios.TabIndex = 5
        Me.HPOldBios.Text = "Select HP Old Bios"
        Me.HPOldBios.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ListView3)
        Me.GroupBox3.Location = New System.Drawing.Point(319, 162)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(294, 154)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Details"
        '
        'ListView3
        '
        Me.ListView3.HideSelection = False
        Me.ListView3.Location = New System.Drawing.Point(7, 19)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(281, 128)
        Me.ListView3.TabIndex = 0
        Me.ListView3.UseCompatibleStateImageBehavior = False
        Me.ListView3.View = System.Windows.Forms.View.Tile
        '
        'MakeHpBios
        '
        Me.MakeHpBios.Location = New System.Drawing.Point(9, 332)
        Me.MakeHpBios.Name = "MakeHpBios"
        Me.MakeHpBios.Size = New System.Drawing.Size(152, 62)
        Me.MakeHpBios.TabIndex = 2
        Me.MakeHpBios.Text = "Save Bios"
        Me.MakeHpBios.UseVisualStyleBackColor = True
        '
        'ProgressBar5
        '
        Me.ProgressBar5.ForeColor = System.Drawing.Color.Blue
        Me.ProgressBar5.Location = New System.Drawing.Point(6, 79)
        Me.ProgressBar5.Name = "ProgressBar5"
        Me.ProgressBar5.Size = New System.Drawing.Size(607, 12)
        Me.ProgressBar5.TabIndex = 1
        '
        'hpBiosSelectBtn
        '
        Me.hpBiosSelectBtn.Location = New System.Drawing.Point(6, 19)
        Me.hpBiosSelectBtn.Name = "hpBiosSelectBtn"
        Me.hpBiosSelectBtn.Size = New System.Drawing.Size(607, 53)
        Me.hpBiosSelectBtn.TabIndex = 0
        Me.hpBiosSelectBtn.Text = "Select HP Bios"
        Me.hpBiosSelectBtn.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'SideAds
        '
        Me.SideAds.BackgroundImage = CType(resources.GetObject("SideAds.BackgroundImage"), System.Drawing.Image)
        Me.SideAds.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.SideAds.Location = New System.Drawing.Point(13, 6)
        Me.SideAds.Name = "SideAds"
        Me.SideAds.Size = New System.Drawing.Size(200, 400)
        Me.SideAds.TabIndex = 6
        Me.SideAds.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(844, 412)
        Me.Controls.Add(Me.SideAds)
        Me.Controls.Add(Me.HpBios)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(860, 450)
        Me.MinimumSize = New System.Drawing.Size(860, 450)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HP Bios Extractor"
        Me.HpBios.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.SideAds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HpBios As GroupBox
    Friend WithEvents Panel5 As Panel
    Friend WithEvents HpBiosSelection As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents HPAuto As RadioButton
    Friend WithEvents HpManual As RadioButton
    Friend WithEvents ecHpbtn As RadioButton
    Friend WithEvents HPOldBios As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ListView3 As ListView
    Friend WithEvents MakeHpBios As Button
    Friend WithEvents ProgressBar5 As ProgressBar
    Friend WithEvents hpBiosSelectBtn As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents OpenFileDialog2 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents SideAds As PictureBox
End Class
