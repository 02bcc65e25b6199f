''' <summary>
''' A fixed-size user control that passes its properties straight through to a decoder checkbox and
''' title label, three indicator controls (link, data received, RTCC with its on/off colours) and
''' text boxes for description, IP address, date/time, temperature and voltage. The IP box is the
''' only one with logic: KeyPress filters each keystroke and TextChanged appends a dot after each
''' completed three-character group. The two handlers share the OnCancel flag: a backspace seen in
''' KeyPress makes the next TextChanged skip dot insertion once and clear the flag.
''' </summary>
Public Class DorveTraControlPanel
    ''' <summary>
    ''' Set by backspace in KeyPress and cleared by the next TextChanged, so deleting the dot after
    ''' a three-digit group doesn't get it appended straight back.
    ''' </summary>
    Private OnCancel As Boolean = False
    Public Sub New()
        Call InitializeComponent()
        ' Minimum and maximum equal to the designed size keep the control from being resized.
        MinimumSize = Size
        MaximumSize = Size
    End Sub

    Public Property DecoderAbilitato() As Boolean
        Get
            Return chkDecoder.Enabled
        End Get
        Set(ByVal value As Boolean)
            chkDecoder.Enabled = value
        End Set
    End Property
    Public Property DecoderSelezionato() As Boolean
        Get
            Return chkDecoder.Checked
        End Get
        Set(ByVal value As Boolean)
            chkDecoder.Checked = value
        End Set
    End Property
    Public Property TitoloDecoder() As String
        Get
            Return lblTitoloDecoder.Text
        End Get
        Set(ByVal value As String)
            lblTitoloDecoder.Text = value
        End Set
    End Property
    Public Property Link() As Boolean
        Get
            Return ncdLink.Value
        End Get
        Set(ByVal value As Boolean)
            ncdLink.Value = value
        End Set
    End Property
    Public Property DataRx() As Boolean
        Get
            Return ncdDataRx.Value
        End Get
        Set(ByVal value As Boolean)
            ncdDataRx.Value = value
        End Set
    End Property
    Public Property RTCC() As Boolean
        Get
            Return ncdRTCC.Value
        End Get
        Set(ByVal value As Boolean)
            ncdRTCC.Value = value
        End Set
    End Property
    Public Property RTCC_ColorOff() As Color
        Get
            Return ncdRTCC.ColorOff
        End Get
        Set(ByVal value As Color)
            ncdRTCC.ColorOff = value
            ' The indicator is redrawn right away so the new colour shows without waiting for a
            ' Value change.
            ncdRTCC.Refresh()
        End Set
    End Property
    Public Property RTCC_ColorOn() As Color
        Get
            Return ncdRTCC.ColorOn
        End Get
        Set(ByVal value As Color)
            ncdRTCC.ColorOn = value
            ncdRTCC.Refresh()
        End Set
    End Property
    Public Property Descrizione() As String
        Get
            Return Me.txtDescrizione.Text
        End Get
        Set(ByVal value As String)
            Me.txtDescrizione.Text = value
        End Set
    End Property
    Public Property Descrizione_ReadOnly() As Boolean
        Get
            Return txtDescrizione.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txtDescrizione.ReadOnly = value
        End Set
    End Property
    Public Property IndirizzoIp() As String
        Get
            Return txtIndirizzoIp.Text
        End Get
        Set(ByVal value As String)
            txtIndirizzoIp.Text = value
        End Set
    End Property
    Public Property IndirizzoIp_ReadOnly() As Boolean
        Get
            Return txtIndirizzoIp.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txtIndirizzoIp.ReadOnly = value
        End Set
    End Property
    Public Property DataOra() As String
        Get
            Return txtDataOra.Text
        End Get
        Set(ByVal value As String)
            txtDataOra.Text = value
        End Set
    End Property
    Public Property Temperatura() As String
        Get
            Return txtTemperatura.Text
        End Get
        Set(ByVal value As String)
            txtTemperatura.Text = value
        End Set
    End Property
    Public Property Tensione() As String
        Get
            Return txtTensione.Text
        End Get
        Set(ByVal value As String)
            txtTensione.Text = value
        End Set
    End Property

    Private Sub txtIndirizzoIp_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtIndirizzoIp.KeyPress
        ' Code 8 is backspace; it is let through and only flags TextChanged.
        If Asc(e.KeyChar) = 8 Then       'Campo cancellato
            OnCancel = True

        ElseIf (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) And Asc(e.KeyChar) <> 46 Then       'Not allowed to press
            e.Handled = True
            Return

        ElseIf (Asc(e.KeyChar) >= 48 Or Asc(e.KeyChar) <= 57) And Asc(e.KeyChar) <> 46 Then     'Digit
            ' A digit is refused once the group it goes into, the one at the caret once any selection
            ' is taken out, already has three characters. For example, "10.200" with the caret at
            ' the end takes no further digit, but does with the whole text or "200" selected.
            If DirectCast(sender, TextBox).Text.Trim().Length > 0 Then    'Non è il primo Digit
                ' The selected text is dropped first, since the typed digit would replace it.
                Dim Testo As String = DirectCast(sender, TextBox).Text.Remove(DirectCast(sender, TextBox).SelectionStart, DirectCast(sender, TextBox).SelectionLength)
                ' Keeps everything before the caret plus the rest of the group up to the next dot,
                ' so Testo ends with the group the digit lands in; "10.200.5" with the caret at 3
                ' gives "10." & "200" = "10.200".
                Testo = Testo.Substring(0, DirectCast(sender, TextBox).SelectionStart) & Testo.Substring(DirectCast(sender, TextBox).SelectionStart).Split("."c)(0)
                ' The group checked is the text after the last dot, or the whole text when there
                ' is no dot; three or more characters there refuses the digit.
                If (Testo.Trim.Contains(".") AndAlso Not (Testo.Trim.Substring(Testo.Trim.LastIndexOf(".") + 1, Testo.Trim.Length - Testo.Trim.LastIndexOf(".") - 1).Count < 3)) Or (Not Testo.Trim.Contains(".") AndAlso Not (Testo.Trim.Length < 3)) Then      'Completamento dell'Octect
                    e.Handled = True
                    Return
                End If

            Else      'Primo Digit
            End If

        ElseIf (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) And Asc(e.KeyChar) = 46 Then       'Punto
            If DirectCast(sender, TextBox).Text.Trim().Length > 0 Then    'Non è il primo punto
                If DirectCast(sender, TextBox).Text.Trim().Length > 0 Then    'Non è il primo Digit
                    ' A dot typed when the text already ends in a dot is refused, so "10." takes
                    ' no second one; only the end of the text is checked, not the caret position.
                    If DirectCast(sender, TextBox).Text.Substring(DirectCast(sender, TextBox).Text.Length - 1, 1) = e.KeyChar Then
                        e.Handled = True
                        Return
                    End If
                End If
                ' Three dots already present means a fourth is refused.
                If DirectCast(sender, TextBox).Text.Where(Function(x) x = e.KeyChar).Count < 3 Then       'Se non ho già 3 punti posso inserirne un altro
                Else
                    e.Handled = True
                    Return
                End If
            Else      'Primo punto
                ' A dot on empty or blank text is refused, so the address can't start with one.
                e.Handled = True
                Return
            End If
        End If
    End Sub
    Private Sub txtIndirizzoIp_TextChanged(sender As Object, e As EventArgs) Handles txtIndirizzoIp.TextChanged
        ' Skips dot insertion once after a backspace.
        If OnCancel Then
            OnCancel = False
            Return
        End If

        If DirectCast(sender, TextBox).Text.Trim.Length > 0 Then
            ' Dots are added only while fewer than three exist, so the fourth group never gets a
            ' trailing dot.
            If DirectCast(sender, TextBox).Text.Count(Function(x) x = ".") < 3 Then
                If Not DirectCast(sender, TextBox).Text.Contains(".") AndAlso DirectCast(sender, TextBox).Text.Trim.Length = 3 OrElse DirectCast(sender, TextBox).Text.Contains(".") AndAlso DirectCast(sender, TextBox).Text.Trim.Substring(DirectCast(sender, TextBox).Text.LastIndexOf(".") + 1).Trim.Length = 3 Then
                    DirectCast(sender, TextBox).Text += "."
                    ' Assigning Text resets the caret to the start, so it is moved back to the end
                    ' to keep typing in order.
                    DirectCast(sender, TextBox).SelectionStart = DirectCast(sender, TextBox).Text.Trim.Length    ' Inserisce il cursore alla fine del testo
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub

End Class
