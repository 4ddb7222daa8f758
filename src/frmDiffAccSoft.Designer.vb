<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDiffAccSoft
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button2 = New System.Windows.Forms.Button
        Me.CmdTally = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.CmdMDAxls = New System.Windows.Forms.Button
        Me.CmdBusy = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.Button2.FlatAppearance.BorderSize = 2
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Moccasin
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(174, 239)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(79, 28)
        Me.Button2.TabIndex = 191
        Me.Button2.Text = "Back"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'CmdTally
        '
        Me.CmdTally.BackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CmdTally.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.CmdTally.FlatAppearance.BorderSize = 2
        Me.CmdTally.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Moccasin
        Me.CmdTally.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdTally.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdTally.ForeColor = System.Drawing.Color.Black
        Me.CmdTally.Location = New System.Drawing.Point(30, 26)
        Me.CmdTally.Name = "CmdTally"
        Me.CmdTally.Size = New System.Drawing.Size(223, 28)
        Me.CmdTally.TabIndex = 190
        Me.CmdTally.Text = "Import From Tally XML"
        Me.CmdTally.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.Button1.FlatAppearance.BorderSize = 2
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Moccasin
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(30, 126)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(223, 28)
        Me.Button1.TabIndex = 192
        Me.Button1.Text = "Import From FarVision Excel"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'CmdMDAxls
        '
        Me.CmdMDAxls.BackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CmdMDAxls.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.CmdMDAxls.FlatAppearance.BorderSize = 2
        Me.CmdMDAxls.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Moccasin
        Me.CmdMDAxls.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdMDAxls.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMDAxls.ForeColor = System.Drawing.Color.Black
        Me.CmdMDAxls.Location = New System.Drawing.Point(30, 176)
        Me.CmdMDAxls.Name = "CmdMDAxls"
        Me.CmdMDAxls.Size = New System.Drawing.Size(223, 28)
        Me.CmdMDAxls.TabIndex = 193
        Me.CmdMDAxls.Text = "Import From JALRIVIA Excel Files"
        Me.CmdMDAxls.UseVisualStyleBackColor = False
        '
        'CmdBusy
        '
        Me.CmdBusy.BackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CmdBusy.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.CmdBusy.FlatAppearance.BorderSize = 2
        Me.CmdBusy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Moccasin
        Me.CmdBusy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdBusy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBusy.ForeColor = System.Drawing.Color.Black
        Me.CmdBusy.Location = New System.Drawing.Point(30, 76)
        Me.CmdBusy.Name = "CmdBusy"
        Me.CmdBusy.Size = New System.Drawing.Size(223, 28)
        Me.CmdBusy.TabIndex = 194
        Me.CmdBusy.Text = "Import From Busy Excel  "
        Me.CmdBusy.UseVisualStyleBackColor = False
        '
        'FrmDiffAccSoft
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(284, 290)
        Me.ControlBox = False
        Me.Controls.Add(Me.CmdBusy)
        Me.Controls.Add(Me.CmdMDAxls)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.CmdTally)
        Me.Name = "FrmDiffAccSoft"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Data From"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CmdTally As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CmdMDAxls As System.Windows.Forms.Button
    Friend WithEvents CmdBusy As System.Windows.Forms.Button
End Class
