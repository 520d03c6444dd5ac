<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.components = New System.ComponentModel.Container()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMI_linia1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_linia2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PokażFormularzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Zakoncz = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ikona = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_linia1 = New System.Windows.Forms.Label()
        Me.lbl_linia2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_param = New System.Windows.Forms.Label()
        Me.lbl_blad = New System.Windows.Forms.Label()
        Me.Tplik = New System.Windows.Forms.Timer(Me.components)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.Path = "c:\"
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipTitle = "Na wyświetlaczu"
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Text = "Wyświetlacz CD 7220"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_linia1, Me.TSMI_linia2, Me.ToolStripSeparator1, Me.PokażFormularzToolStripMenuItem, Me.TSMI_Zakoncz})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(201, 98)
        '
        'TSMI_linia1
        '
        Me.TSMI_linia1.BackColor = System.Drawing.SystemColors.Control
        Me.TSMI_linia1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSMI_linia1.Enabled = False
        Me.TSMI_linia1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TSMI_linia1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.TSMI_linia1.Name = "TSMI_linia1"
        Me.TSMI_linia1.Size = New System.Drawing.Size(200, 22)
        Me.TSMI_linia1.Text = "   123"
        Me.TSMI_linia1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TSMI_linia2
        '
        Me.TSMI_linia2.BackColor = System.Drawing.SystemColors.Control
        Me.TSMI_linia2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSMI_linia2.Enabled = False
        Me.TSMI_linia2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TSMI_linia2.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.TSMI_linia2.Name = "TSMI_linia2"
        Me.TSMI_linia2.Size = New System.Drawing.Size(200, 22)
        Me.TSMI_linia2.Text = "123456789_123456789_"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(197, 6)
        '
        'PokażFormularzToolStripMenuItem
        '
        Me.PokażFormularzToolStripMenuItem.Name = "PokażFormularzToolStripMenuItem"
        Me.PokażFormularzToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.PokażFormularzToolStripMenuItem.Text = "  Pokaż formularz"
        '
        'TSMI_Zakoncz
        '
        Me.TSMI_Zakoncz.Name = "TSMI_Zakoncz"
        Me.TSMI_Zakoncz.Size = New System.Drawing.Size(200, 22)
        Me.TSMI_Zakoncz.Text = "  Zakończ"
        '
        'btn_ikona
        '
        Me.btn_ikona.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_ikona.Location = New System.Drawing.Point(306, 154)
        Me.btn_ikona.Name = "btn_ikona"
        Me.btn_ikona.Size = New System.Drawing.Size(119, 23)
        Me.btn_ikona.TabIndex = 7
        Me.btn_ikona.Text = "Ukryj formularz"
        Me.btn_ikona.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Linia 1:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Linia 2:"
        '
        'lbl_linia1
        '
        Me.lbl_linia1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_linia1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_linia1.Location = New System.Drawing.Point(70, 18)
        Me.lbl_linia1.Name = "lbl_linia1"
        Me.lbl_linia1.Size = New System.Drawing.Size(355, 18)
        Me.lbl_linia1.TabIndex = 10
        Me.lbl_linia1.Text = "   "
        Me.lbl_linia1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_linia2
        '
        Me.lbl_linia2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_linia2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_linia2.Location = New System.Drawing.Point(70, 48)
        Me.lbl_linia2.Name = "lbl_linia2"
        Me.lbl_linia2.Size = New System.Drawing.Size(355, 18)
        Me.lbl_linia2.TabIndex = 11
        Me.lbl_linia2.Text = "   "
        Me.lbl_linia2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        '
        'lbl_param
        '
        Me.lbl_param.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_param.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_param.Location = New System.Drawing.Point(20, 78)
        Me.lbl_param.Name = "lbl_param"
        Me.lbl_param.Size = New System.Drawing.Size(405, 19)
        Me.lbl_param.TabIndex = 12
        Me.lbl_param.Text = "   "
        '
        'lbl_blad
        '
        Me.lbl_blad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_blad.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_blad.Location = New System.Drawing.Point(20, 110)
        Me.lbl_blad.Name = "lbl_blad"
        Me.lbl_blad.Size = New System.Drawing.Size(280, 67)
        Me.lbl_blad.TabIndex = 15
        Me.lbl_blad.Text = "   "
        '
        'Tplik
        '
        Me.Tplik.Interval = 150
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(446, 190)
        Me.Controls.Add(Me.lbl_param)
        Me.Controls.Add(Me.lbl_blad)
        Me.Controls.Add(Me.lbl_linia2)
        Me.Controls.Add(Me.lbl_linia1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_ikona)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.Text = "Wyświetlacz CD 7220"
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents btn_ikona As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PokażFormularzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Zakoncz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_linia2 As System.Windows.Forms.Label
    Friend WithEvents lbl_linia1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TSMI_linia1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_linia2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbl_param As System.Windows.Forms.Label
    Friend WithEvents lbl_blad As System.Windows.Forms.Label
    Friend WithEvents Tplik As System.Windows.Forms.Timer

End Class
