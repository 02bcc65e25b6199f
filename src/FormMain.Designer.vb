<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormMain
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
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tsbConnect = New System.Windows.Forms.ToolStripButton()
        Me.tsbCancel = New System.Windows.Forms.ToolStripButton()
        Me.tsbDisconnect = New System.Windows.Forms.ToolStripButton()
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbSelectAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbUnselectAll = New System.Windows.Forms.ToolStripButton()
        Me.tsddbLingue = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmiItaliano = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiInglese = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbSupport = New System.Windows.Forms.ToolStripButton()
        Me.tsbInstruction = New System.Windows.Forms.ToolStripButton()
        Me.tsbAbout = New System.Windows.Forms.ToolStripButton()
        Me.flpDecoders = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlComandi = New System.Windows.Forms.Panel()
        Me.btnGetTime = New System.Windows.Forms.Button()
        Me.btnSetTime = New System.Windows.Forms.Button()
        Me.btnSync = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.ts.SuspendLayout()
        Me.pnlComandi.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts
        '
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbConnect, Me.tsbCancel, Me.tsbDisconnect, Me.tsbEdit, Me.tsbSave, Me.tsbSelectAll, Me.tsbUnselectAll, Me.tsddbLingue, Me.tsbSupport, Me.tsbInstruction, Me.tsbAbout})
        Me.ts.Location = New System.Drawing.Point(0, 0)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(1370, 25)
        Me.ts.TabIndex = 0
        '
        'tsbConnect
        '
        Me.tsbConnect.Image = My.Resources.Connect
        Me.tsbConnect.Name = "tsbConnect"
        '
        'tsbCancel
        '
        Me.tsbCancel.Enabled = False
        Me.tsbCancel.Image = My.Resources.Cancel
        Me.tsbCancel.Name = "tsbCancel"
        '
        'tsbDisconnect
        '
        Me.tsbDisconnect.Enabled = False
        Me.tsbDisconnect.Image = My.Resources.Disconnect
        Me.tsbDisconnect.Name = "tsbDisconnect"
        '
        'tsbEdit
        '
        Me.tsbEdit.Image = My.Resources.Edit
        Me.tsbEdit.Name = "tsbEdit"
        '
        'tsbSave
        '
        Me.tsbSave.Enabled = False
        Me.tsbSave.Image = My.Resources.Save
        Me.tsbSave.Name = "tsbSave"
        '
        'tsbSelectAll
        '
        Me.tsbSelectAll.Image = My.Resources.Checked
        Me.tsbSelectAll.Name = "tsbSelectAll"
        '
        'tsbUnselectAll
        '
        Me.tsbUnselectAll.Image = My.Resources.Unchecked
        Me.tsbUnselectAll.Name = "tsbUnselectAll"
        '
        'tsddbLingue
        '
        Me.tsddbLingue.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiItaliano, Me.tsmiInglese})
        Me.tsddbLingue.Image = My.Resources.Language
        Me.tsddbLingue.Name = "tsddbLingue"
        '
        'tsmiItaliano
        '
        Me.tsmiItaliano.Image = My.Resources.Language_IT
        Me.tsmiItaliano.Name = "tsmiItaliano"
        '
        'tsmiInglese
        '
        Me.tsmiInglese.Image = My.Resources.Language_EN
        Me.tsmiInglese.Name = "tsmiInglese"
        '
        'tsbSupport
        '
        Me.tsbSupport.Image = My.Resources.Support
        Me.tsbSupport.Name = "tsbSupport"
        '
        'tsbInstruction
        '
        Me.tsbInstruction.Image = My.Resources.Manual
        Me.tsbInstruction.Name = "tsbInstruction"
        '
        'tsbAbout
        '
        Me.tsbAbout.Image = My.Resources.About
        Me.tsbAbout.Name = "tsbAbout"
        '
        'flpDecoders
        '
        Me.flpDecoders.AutoScroll = True
        Me.flpDecoders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpDecoders.Location = New System.Drawing.Point(0, 25)
        Me.flpDecoders.Name = "flpDecoders"
        Me.flpDecoders.Size = New System.Drawing.Size(1370, 530)
        Me.flpDecoders.TabIndex = 1
        '
        'pnlComandi
        '
        Me.pnlComandi.Controls.Add(Me.btnGetTime)
        Me.pnlComandi.Controls.Add(Me.btnSetTime)
        Me.pnlComandi.Controls.Add(Me.btnSync)
        Me.pnlComandi.Controls.Add(Me.btnReset)
        Me.pnlComandi.Controls.Add(Me.lblInfo)
        Me.pnlComandi.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComandi.Location = New System.Drawing.Point(0, 555)
        Me.pnlComandi.Name = "pnlComandi"
        Me.pnlComandi.Size = New System.Drawing.Size(1370, 45)
        Me.pnlComandi.TabIndex = 2
        '
        'btnGetTime
        '
        Me.btnGetTime.Location = New System.Drawing.Point(6, 8)
        Me.btnGetTime.Name = "btnGetTime"
        Me.btnGetTime.Size = New System.Drawing.Size(130, 30)
        Me.btnGetTime.TabIndex = 0
        Me.btnGetTime.UseVisualStyleBackColor = True
        '
        'btnSetTime
        '
        Me.btnSetTime.Location = New System.Drawing.Point(142, 8)
        Me.btnSetTime.Name = "btnSetTime"
        Me.btnSetTime.Size = New System.Drawing.Size(130, 30)
        Me.btnSetTime.TabIndex = 1
        Me.btnSetTime.UseVisualStyleBackColor = True
        '
        'btnSync
        '
        Me.btnSync.Location = New System.Drawing.Point(278, 8)
        Me.btnSync.Name = "btnSync"
        Me.btnSync.Size = New System.Drawing.Size(130, 30)
        Me.btnSync.TabIndex = 2
        Me.btnSync.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(414, 8)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(130, 30)
        Me.btnReset.TabIndex = 3
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(556, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(800, 30)
        Me.lblInfo.TabIndex = 4
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1370, 600)
        Me.Controls.Add(Me.flpDecoders)
        Me.Controls.Add(Me.pnlComandi)
        Me.Controls.Add(Me.ts)
        Me.Icon = My.Resources.DorveTra
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EvleLix"
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.pnlComandi.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts As Windows.Forms.ToolStrip
    Friend WithEvents tsbConnect As Windows.Forms.ToolStripButton
    Friend WithEvents tsbCancel As Windows.Forms.ToolStripButton
    Friend WithEvents tsbDisconnect As Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As Windows.Forms.ToolStripButton
    Friend WithEvents tsbSave As Windows.Forms.ToolStripButton
    Friend WithEvents tsbSelectAll As Windows.Forms.ToolStripButton
    Friend WithEvents tsbUnselectAll As Windows.Forms.ToolStripButton
    Friend WithEvents tsddbLingue As Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsmiItaliano As Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiInglese As Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbSupport As Windows.Forms.ToolStripButton
    Friend WithEvents tsbInstruction As Windows.Forms.ToolStripButton
    Friend WithEvents tsbAbout As Windows.Forms.ToolStripButton
    Friend WithEvents flpDecoders As Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlComandi As Windows.Forms.Panel
    Friend WithEvents btnGetTime As Windows.Forms.Button
    Friend WithEvents btnSetTime As Windows.Forms.Button
    Friend WithEvents btnSync As Windows.Forms.Button
    Friend WithEvents btnReset As Windows.Forms.Button
    Friend WithEvents lblInfo As Windows.Forms.Label
End Class
