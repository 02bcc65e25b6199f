<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormStartup
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        pct = New PictureBox()
        lbl = New Label()
        CType(pct, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' pct
        ' 
        pct.BackgroundImage = My.Resources.DorveTra1
        pct.BackgroundImageLayout = ImageLayout.Zoom
        pct.Location = New Point(0, 0)
        pct.Name = "pct"
        pct.Size = New Size(308, 107)
        pct.TabIndex = 0
        pct.TabStop = False
        ' 
        ' lbl
        ' 
        lbl.BorderStyle = BorderStyle.FixedSingle
        lbl.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lbl.Location = New Point(18, 109)
        lbl.Name = "lbl"
        lbl.Size = New Size(272, 23)
        lbl.TabIndex = 1
        lbl.Text = "... Fase ..."
        lbl.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' FormStartup
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(308, 134)
        Controls.Add(lbl)
        Controls.Add(pct)
        FormBorderStyle = FormBorderStyle.None
        Name = "FormStartup"
        StartPosition = FormStartPosition.CenterScreen
        Text = "FormStartup"
        CType(pct, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents pct As PictureBox
    Friend WithEvents lbl As Label
End Class
