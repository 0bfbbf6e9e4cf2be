' Draws a custom progress bar control in one of two modes, chosen in OnPaint. One mode is a
' gradient fill whose width is proportional to Value within Minimum..Maximum. The other, used when
' AutoProgress is set, is an animated field of slanted stripes inside a sunken border. In auto
' mode the timer's Tick handler repaints and advances a shared tick counter, and
' AutoDrawProgressBar turns that counter into a stripe offset, so the stripes shift with each
' tick. Setting Value repaints at once; range and colour changes wait for the next repaint.
Namespace AutoFTPManager
Partial Public Class cCustProgBar

    ''' <summary>
    ''' Animation counter: steps 0, 10, ... 100 and then back to 0, one step per timer tick; divided
    ''' by 10 it gives the stripe offset in pixels.
    ''' </summary>
    Dim m_iTickCount As Int16

    Dim m_iMaximum As Int32
    Dim m_iMinimum As Int32
    Dim m_iValue As Int32
    Dim m_bAuto As Boolean
    Dim m_FillColor1 As System.Drawing.Color
    Dim m_FillColor2 As System.Drawing.Color
    Dim m_AutoFillColor1 As System.Drawing.Color
    Dim m_AutoFillColor2 As System.Drawing.Color

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        Me.BackColor = System.Drawing.SystemColors.Control
        m_iTickCount = 0 'auto ticker

        ' Defaults draw a determinate bar a quarter full (25 of 0..100) in the system highlight
        ' colours.
        m_bAuto = False
        m_iMaximum = 100
        m_iMinimum = 0
        m_iValue = 25
        m_FillColor1 = System.Drawing.SystemColors.Highlight
        m_FillColor2 = System.Drawing.SystemColors.HighlightText
        m_AutoFillColor1 = System.Drawing.Color.GreenYellow
        m_AutoFillColor2 = System.Drawing.Color.Green
    End Sub

    ''' <summary>
    ''' Runs the timer without touching the AutoProgress flag, so ticks repaint but the drawing mode
    ''' stays as it was.
    ''' </summary>
    Public Sub AutoStart()
        tmrProgress.Start()
    End Sub
    Public Sub AutoStop()
        tmrProgress.Stop()
    End Sub

    Private Sub AutoDrawProgressBar(ByVal e As System.Drawing.Graphics)
        Dim spacePen As New Pen(m_FillColor2)
        Dim aPoints(1) As Point
        Dim bPoints(1) As Point
        Dim darkPen As New Pen(System.Drawing.SystemColors.ControlDark, 1)
        Dim lightPen As New Pen(System.Drawing.SystemColors.ControlLightLight, 1)
        ' Border thickness is a tenth of the height: Height 23 gives CInt(2.3) = 2, so the fill
        ' rectangle below is inset 2 pixels on every side.
        Dim iShift As Int32 = CInt(Height / 10)
        Dim iCurrent As Int16
        Dim iOrg As Int16
        If m_iTickCount > 0 Then
            ' Counter values are multiples of 10, so this gives an exact offset from 0 to 10.
            iCurrent = CShort(m_iTickCount / 10)
        Else
            iCurrent = 0
        End If

        iOrg = iCurrent

        ' Stripe count: Width 150 gives CShort(7.5) = 8 (round-half-to-even), times 1.5 is 12, so
        ' the loop draws 24 stripes 8 pixels apart, from x = 8 to 192, running past the right
        ' edge.
        Dim iGapCount As Int16 = CShort(Width / 20)
        iGapCount = CShort(iGapCount * 1.5)

        Dim aSpacers() As Point

        aPoints(0) = New Point(0, 0)
        aPoints(1) = New Point(0, Height)
        bPoints(0) = New Point(Width, 0)
        bPoints(1) = New Point(Width, Height)

        darkPen.Width = iShift
        lightPen.Width = iShift

        Dim OuterRect As New Rectangle(iShift, iShift, Width - (iShift * 2), Height - (iShift * 2))
        Dim oBrush As New SolidBrush(m_FillColor1)


        ''''''''''''''''''''''''''''''''''''''''''''''
        'fill outer
        e.FillRectangle(oBrush, OuterRect)
        spacePen.Width = 2

        For Ctr As Int16 = 1 To CShort(iGapCount * 2)
            If aSpacers Is Nothing Then
                ReDim aSpacers(1)
            ElseIf UBound(aSpacers) = 1 Then
                ReDim Preserve aSpacers(3)
            Else
                ReDim Preserve aSpacers(UBound(aSpacers) + 2)
            End If

            ' Each stripe starts 8 pixels right of the last; its bottom end sits 5 pixels further
            ' left, which gives the slant.
            iCurrent = CShort(iCurrent + 8)
            If iCurrent > 5 Then
                e.DrawLine(spacePen, CInt(iCurrent), iShift, iCurrent - 5, Height - (iShift * 2))
            Else
                e.DrawLine(spacePen, CInt(iCurrent), iShift, 10, Height - (iShift * 2))
            End If


        Next


        ' Draws the stripe at the starting offset itself, which the loop skips because it
        ' increments before drawing.
        e.DrawLine(spacePen, CInt(iOrg), iShift, iOrg - 5, Height - (iShift * 2))

        ' Dark top and left edges with light bottom and right edges give a sunken frame iShift
        ' pixels thick.
        e.DrawLine(darkPen, aPoints(0), aPoints(1))
        e.DrawLine(darkPen, aPoints(0), bPoints(0))

        e.DrawLine(lightPen, bPoints(0), bPoints(1))
        e.DrawLine(lightPen, aPoints(1), bPoints(1))


        spacePen.Dispose()
        darkPen.Dispose()
        lightPen.Dispose()
        oBrush.Dispose()
    End Sub
    Private Sub DrawProgressBar(ByVal e As System.Drawing.Graphics)
        ' Bar width scales Value against the span from Minimum to Maximum. Example: Width 150,
        ' Value 25, Minimum 0, Maximum 100 gives 37.5, which CInt rounds to 38 pixels.
        Dim barRect As New Rectangle(0, 0, CInt((Width * (m_iValue - m_iMinimum)) / (m_iMaximum - m_iMinimum)), Height)
        Dim barBrush As New SolidBrush(m_FillColor1)
        ' The gradient spans only the filled rectangle, so the full FillColor1-to-FillColor2 sweep
        ' is squeezed or stretched as Value changes.
        Dim fillBrush As New System.Drawing.Drawing2D.LinearGradientBrush(barRect, m_FillColor1, m_FillColor2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)

        e.FillRectangle(fillBrush, barRect)

        barBrush.Dispose()

        fillBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Repaints before advancing, so each frame uses the counter left by the previous tick; after
    ''' 100 it wraps to 0, giving 11 frames per cycle.
    ''' </summary>
    Private Sub tmrProgress_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProgress.Tick

        Me.Refresh()
        If m_iTickCount = 100 Then
            m_iTickCount = 0
        Else
            m_iTickCount = CShort(m_iTickCount + 10)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)

        If Me.m_bAuto Then
            AutoDrawProgressBar(pe.Graphics)
        Else
            ' A Value at or below Minimum gives a zero-width rectangle, and a LinearGradientBrush
            ' cannot be built on that, so nothing is drawn; nor with no span to scale against.
            If m_iValue > m_iMinimum And m_iMaximum > m_iMinimum Then
                DrawProgressBar(pe.Graphics)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Changing the range does not repaint; the new scale shows on the next paint or Value change.
    ''' </summary>
    Public Property Maximum() As Int32
        Get
            Return Me.m_iMaximum
        End Get
        Set(ByVal Value As Int32)
            m_iMaximum = Value
        End Set
    End Property

    Public Property Minimum() As Int32
        Get
            Return Me.m_iMinimum
        End Get
        Set(ByVal Value As Int32)
            m_iMinimum = Value
        End Set
    End Property

    Public Property Value() As Int32
        Get
            Return Me.m_iValue
        End Get
        Set(ByVal Value As Int32)
            ' Refresh repaints synchronously, so the bar tracks Value immediately.
            m_iValue = Value
            Me.Refresh()
        End Set
    End Property

    Public Property AutoProgress() As Boolean
        Get
            Return Me.m_bAuto
        End Get
        Set(ByVal Value As Boolean)
            ' Switching the mode also starts or stops the timer that drives the stripe animation.
            m_bAuto = Value
            If m_bAuto = True Then
                tmrProgress.Start()
            Else
                tmrProgress.Stop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used by both modes: it is the gradient start colour in value mode and the inset fill in auto
    ''' mode; setting it does not repaint.
    ''' </summary>
    Public Property FillColor1() As System.Drawing.Color
        Get
            Return Me.m_FillColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_FillColor1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Gradient end colour in value mode and stripe colour in auto mode.
    ''' </summary>
    Public Property FillColor2() As System.Drawing.Color
        Get
            Return Me.m_FillColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_FillColor2 = Value
        End Set
    End Property

    Public Property AutoFillColor1() As System.Drawing.Color
        Get
            Return Me.m_AutoFillColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_AutoFillColor1 = Value
        End Set
    End Property

    Public Property AutoFillColor2() As System.Drawing.Color
        Get
            Return Me.m_AutoFillColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_AutoFillColor2 = Value
        End Set
    End Property

End Class
End Namespace
