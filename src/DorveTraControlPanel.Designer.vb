<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DorveTraControlPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.chkDecoder = New System.Windows.Forms.CheckBox()
        Me.lblTitoloDecoder = New System.Windows.Forms.Label()
        Me.pnlDecoder1 = New System.Windows.Forms.Panel()
        Me.lblTensione = New System.Windows.Forms.Label()
        Me.txtTensione = New System.Windows.Forms.TextBox()
        Me.lblRTCC = New System.Windows.Forms.Label()
        Me.ncdRTCC = New EvleLix.Indicatore()
        Me.lblTemperatura = New System.Windows.Forms.Label()
        Me.txtTemperatura = New System.Windows.Forms.TextBox()
        Me.lblLink = New System.Windows.Forms.Label()
        Me.lblIndirizzoIp = New System.Windows.Forms.Label()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblDataOra = New System.Windows.Forms.Label()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.txtIndirizzoIp = New System.Windows.Forms.TextBox()
        Me.txtDataOra = New System.Windows.Forms.TextBox()
        Me.lblDataRx = New System.Windows.Forms.Label()
        Me.ncdLink = New EvleLix.Indicatore()
        Me.ncdDataRx = New EvleLix.Indicatore()
        Me.pnlDecoder1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkDecoder
        '
        Me.chkDecoder.BackColor = System.Drawing.Color.SkyBlue
        Me.chkDecoder.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkDecoder.Enabled = False
        Me.chkDecoder.Location = New System.Drawing.Point(1, 1)
        Me.chkDecoder.Name = "chkDecoder"
        Me.chkDecoder.Size = New System.Drawing.Size(21, 21)
        Me.chkDecoder.TabIndex = 29
        Me.chkDecoder.UseVisualStyleBackColor = False
        '
        'lblTitoloDecoder
        '
        Me.lblTitoloDecoder.BackColor = System.Drawing.Color.SkyBlue
        Me.lblTitoloDecoder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitoloDecoder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitoloDecoder.Location = New System.Drawing.Point(0, 0)
        Me.lblTitoloDecoder.Name = "lblTitoloDecoder"
        Me.lblTitoloDecoder.Size = New System.Drawing.Size(265, 23)
        Me.lblTitoloDecoder.TabIndex = 28
        Me.lblTitoloDecoder.Text = "Decoder"
        Me.lblTitoloDecoder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlDecoder1
        '
        Me.pnlDecoder1.BackColor = System.Drawing.Color.PaleTurquoise
        Me.pnlDecoder1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDecoder1.Controls.Add(Me.lblTensione)
        Me.pnlDecoder1.Controls.Add(Me.txtTensione)
        Me.pnlDecoder1.Controls.Add(Me.lblRTCC)
        Me.pnlDecoder1.Controls.Add(Me.ncdRTCC)
        Me.pnlDecoder1.Controls.Add(Me.lblTemperatura)
        Me.pnlDecoder1.Controls.Add(Me.txtTemperatura)
        Me.pnlDecoder1.Controls.Add(Me.lblLink)
        Me.pnlDecoder1.Controls.Add(Me.lblIndirizzoIp)
        Me.pnlDecoder1.Controls.Add(Me.lblDescrizione)
        Me.pnlDecoder1.Controls.Add(Me.lblDataOra)
        Me.pnlDecoder1.Controls.Add(Me.txtDescrizione)
        Me.pnlDecoder1.Controls.Add(Me.txtIndirizzoIp)
        Me.pnlDecoder1.Controls.Add(Me.txtDataOra)
        Me.pnlDecoder1.Controls.Add(Me.lblDataRx)
        Me.pnlDecoder1.Controls.Add(Me.ncdLink)
        Me.pnlDecoder1.Controls.Add(Me.ncdDataRx)
        Me.pnlDecoder1.Location = New System.Drawing.Point(0, 22)
        Me.pnlDecoder1.Name = "pnlDecoder1"
        Me.pnlDecoder1.Size = New System.Drawing.Size(265, 225)
        Me.pnlDecoder1.TabIndex = 107
        '
        'lblTensione
        '
        Me.lblTensione.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTensione.Location = New System.Drawing.Point(7, 195)
        Me.lblTensione.Name = "lblTensione"
        Me.lblTensione.Size = New System.Drawing.Size(100, 23)
        Me.lblTensione.TabIndex = 18
        Me.lblTensione.Text = "Tensione"
        Me.lblTensione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTensione
        '
        Me.txtTensione.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTensione.Location = New System.Drawing.Point(113, 195)
        Me.txtTensione.Name = "txtTensione"
        Me.txtTensione.ReadOnly = True
        Me.txtTensione.Size = New System.Drawing.Size(145, 22)
        Me.txtTensione.TabIndex = 19
        Me.txtTensione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblRTCC
        '
        Me.lblRTCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRTCC.Location = New System.Drawing.Point(8, 59)
        Me.lblRTCC.Name = "lblRTCC"
        Me.lblRTCC.Size = New System.Drawing.Size(99, 23)
        Me.lblRTCC.TabIndex = 16
        Me.lblRTCC.Text = "RTCC"
        Me.lblRTCC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ncdRTCC
        '
        Me.ncdRTCC.BackColor = System.Drawing.Color.Transparent
        Me.ncdRTCC.ColorOff = System.Drawing.Color.Silver
        Me.ncdRTCC.ColorOn = System.Drawing.Color.LimeGreen
        Me.ncdRTCC.Location = New System.Drawing.Point(178, 63)
        Me.ncdRTCC.Name = "ncdRTCC"
        Me.ncdRTCC.Size = New System.Drawing.Size(15, 15)
        Me.ncdRTCC.TabIndex = 17
        Me.ncdRTCC.Value = False
        '
        'lblTemperatura
        '
        Me.lblTemperatura.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemperatura.Location = New System.Drawing.Point(7, 167)
        Me.lblTemperatura.Name = "lblTemperatura"
        Me.lblTemperatura.Size = New System.Drawing.Size(100, 23)
        Me.lblTemperatura.TabIndex = 14
        Me.lblTemperatura.Text = "Temperatura"
        Me.lblTemperatura.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTemperatura
        '
        Me.txtTemperatura.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTemperatura.Location = New System.Drawing.Point(113, 167)
        Me.txtTemperatura.Name = "txtTemperatura"
        Me.txtTemperatura.ReadOnly = True
        Me.txtTemperatura.Size = New System.Drawing.Size(145, 22)
        Me.txtTemperatura.TabIndex = 15
        Me.txtTemperatura.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLink
        '
        Me.lblLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLink.Location = New System.Drawing.Point(8, 5)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(99, 23)
        Me.lblLink.TabIndex = 4
        Me.lblLink.Text = "Connessione"
        Me.lblLink.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIndirizzoIp
        '
        Me.lblIndirizzoIp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIndirizzoIp.Location = New System.Drawing.Point(7, 113)
        Me.lblIndirizzoIp.Name = "lblIndirizzoIp"
        Me.lblIndirizzoIp.Size = New System.Drawing.Size(100, 23)
        Me.lblIndirizzoIp.TabIndex = 10
        Me.lblIndirizzoIp.Text = "Indirizzo IP"
        Me.lblIndirizzoIp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDescrizione
        '
        Me.lblDescrizione.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescrizione.Location = New System.Drawing.Point(7, 86)
        Me.lblDescrizione.Name = "lblDescrizione"
        Me.lblDescrizione.Size = New System.Drawing.Size(100, 23)
        Me.lblDescrizione.TabIndex = 8
        Me.lblDescrizione.Text = "Descrizione"
        Me.lblDescrizione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDataOra
        '
        Me.lblDataOra.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataOra.Location = New System.Drawing.Point(7, 140)
        Me.lblDataOra.Name = "lblDataOra"
        Me.lblDataOra.Size = New System.Drawing.Size(100, 23)
        Me.lblDataOra.TabIndex = 12
        Me.lblDataOra.Text = "Data e Ora"
        Me.lblDataOra.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDescrizione
        '
        Me.txtDescrizione.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescrizione.Location = New System.Drawing.Point(113, 86)
        Me.txtDescrizione.MaxLength = 20
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.ReadOnly = True
        Me.txtDescrizione.Size = New System.Drawing.Size(145, 22)
        Me.txtDescrizione.TabIndex = 9
        Me.txtDescrizione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIndirizzoIp
        '
        Me.txtIndirizzoIp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIndirizzoIp.Location = New System.Drawing.Point(113, 113)
        Me.txtIndirizzoIp.Name = "txtIndirizzoIp"
        Me.txtIndirizzoIp.ReadOnly = True
        Me.txtIndirizzoIp.Size = New System.Drawing.Size(145, 22)
        Me.txtIndirizzoIp.TabIndex = 11
        Me.txtIndirizzoIp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDataOra
        '
        Me.txtDataOra.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataOra.Location = New System.Drawing.Point(113, 140)
        Me.txtDataOra.Name = "txtDataOra"
        Me.txtDataOra.ReadOnly = True
        Me.txtDataOra.Size = New System.Drawing.Size(145, 22)
        Me.txtDataOra.TabIndex = 13
        Me.txtDataOra.Text = "01/01/1990 00:00:00.000"
        Me.txtDataOra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDataRx
        '
        Me.lblDataRx.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataRx.Location = New System.Drawing.Point(8, 32)
        Me.lblDataRx.Name = "lblDataRx"
        Me.lblDataRx.Size = New System.Drawing.Size(99, 23)
        Me.lblDataRx.TabIndex = 6
        Me.lblDataRx.Text = "Data RX"
        Me.lblDataRx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ncdLink
        '
        Me.ncdLink.BackColor = System.Drawing.Color.Transparent
        Me.ncdLink.ColorOff = System.Drawing.Color.Silver
        Me.ncdLink.ColorOn = System.Drawing.Color.LimeGreen
        Me.ncdLink.Location = New System.Drawing.Point(178, 9)
        Me.ncdLink.Name = "ncdLink"
        Me.ncdLink.Size = New System.Drawing.Size(15, 15)
        Me.ncdLink.TabIndex = 5
        Me.ncdLink.Value = False
        '
        'ncdDataRx
        '
        Me.ncdDataRx.BackColor = System.Drawing.Color.Transparent
        Me.ncdDataRx.ColorOff = System.Drawing.Color.Silver
        Me.ncdDataRx.ColorOn = System.Drawing.Color.LimeGreen
        Me.ncdDataRx.Location = New System.Drawing.Point(178, 36)
        Me.ncdDataRx.Name = "ncdDataRx"
        Me.ncdDataRx.Size = New System.Drawing.Size(15, 15)
        Me.ncdDataRx.TabIndex = 7
        Me.ncdDataRx.Value = False
        '
        'DorveTraControlPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Violet
        Me.Controls.Add(Me.pnlDecoder1)
        Me.Controls.Add(Me.chkDecoder)
        Me.Controls.Add(Me.lblTitoloDecoder)
        Me.Name = "DorveTraControlPanel"
        Me.Size = New System.Drawing.Size(265, 247)
        Me.pnlDecoder1.ResumeLayout(False)
        Me.pnlDecoder1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents chkDecoder As Windows.Forms.CheckBox
    Friend WithEvents lblTitoloDecoder As Windows.Forms.Label
    Friend WithEvents pnlDecoder1 As Windows.Forms.Panel
    Friend WithEvents lblRTCC As Windows.Forms.Label
    Friend WithEvents ncdRTCC As Indicatore
    Friend WithEvents lblTemperatura As Windows.Forms.Label
    Friend WithEvents txtTemperatura As Windows.Forms.TextBox
    Friend WithEvents lblLink As Windows.Forms.Label
    Friend WithEvents lblIndirizzoIp As Windows.Forms.Label
    Friend WithEvents lblDescrizione As Windows.Forms.Label
    Friend WithEvents lblDataOra As Windows.Forms.Label
    Friend WithEvents txtDescrizione As Windows.Forms.TextBox
    Friend WithEvents txtIndirizzoIp As Windows.Forms.TextBox
    Friend WithEvents txtDataOra As Windows.Forms.TextBox
    Friend WithEvents lblDataRx As Windows.Forms.Label
    Friend WithEvents ncdLink As Indicatore
    Friend WithEvents ncdDataRx As Indicatore
    Friend WithEvents lblTensione As Windows.Forms.Label
    Friend WithEvents txtTensione As Windows.Forms.TextBox
End Class
