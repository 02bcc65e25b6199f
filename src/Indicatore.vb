''' <summary>
''' A round lamp: a filled circle in ColorOn while Value is True, else in ColorOff.
''' </summary>
Public Class Indicatore
    Inherits Control

    Private _Value As Boolean = False
    Private _ColorOn As Color = Color.LimeGreen
    Private _ColorOff As Color = Color.Silver

    Public Sub New()
        ' The designer gives the lamp a transparent BackColor, which needs this style.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    Public Property Value() As Boolean
        Get
            Return _Value
        End Get
        Set(ByVal value As Boolean)
            _Value = value
            Invalidate()
        End Set
    End Property
    Public Property ColorOn() As Color
        Get
            Return _ColorOn
        End Get
        Set(ByVal value As Color)
            _ColorOn = value
            Invalidate()
        End Set
    End Property
    Public Property ColorOff() As Color
        Get
            Return _ColorOff
        End Get
        Set(ByVal value As Color)
            _ColorOff = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using b As New SolidBrush(If(_Value, _ColorOn, _ColorOff))
            e.Graphics.FillEllipse(b, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub

End Class
