' Panel whose background is a linear gradient from ColorA to ColorB across the client area,
' horizontal by default. On each paint, OnPaintBackground builds a new gradient brush for the
' current size and colors and disposes the previous one, so the panel holds at most one live
' brush; Dispose releases it. Setting either color, resizing (through ResizeRedraw) or scrolling
' invalidates the panel, so the gradient is drawn again.
Option Strict On
Public Class FTGradientPanel
    Inherits Panel

    'private member variables
    Private m_ColorA As Color = Color.FromArgb(165, 203, 151)
    Private m_ColorB As Color = Color.White
    Private m_GradientFillStyle As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal

    'used to change rendering when gradient color or fill style is changed
    Private m_gradientBrush As Brush
    Private handlerGradientChanged As New EventHandler(AddressOf GradientChanged)

    Public Sub New()
        MyBase.New()
        ' Important for resize redraw
        Me.ResizeRedraw = True
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not m_gradientBrush Is Nothing Then
            m_gradientBrush.Dispose()
        End If
        ' The brush is rebuilt on every paint from the current ClientRectangle, so a resize or a
        ' color change needs no other bookkeeping.
        m_gradientBrush = New Drawing2D.LinearGradientBrush(ClientRectangle, _
            m_ColorA, m_ColorB, m_GradientFillStyle)

        e.Graphics.FillRectangle(m_gradientBrush, ClientRectangle)

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If Not m_gradientBrush Is Nothing Then
                m_gradientBrush.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnScroll(se As ScrollEventArgs)
        MyBase.OnScroll(se)
        Invalidate()
    End Sub

    Private Sub GradientChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_gradientBrush Is Nothing Then
            m_gradientBrush.Dispose()
            m_gradientBrush = Nothing
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' The property is typed as Object, but the setter converts with CType, so assigning anything
    ''' other than a Color throws InvalidCastException.
    ''' </summary>
    Public Property ColorA() As Object
        Get
            Return m_ColorA
        End Get
        Set(ByVal value As Object)
            m_ColorA = CType(value, Color)
            GradientChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property ColorB() As Object
        Get
            Return m_ColorB
        End Get
        Set(ByVal value As Object)
            m_ColorB = CType(value, Color)
            GradientChanged(Me, EventArgs.Empty)
        End Set
    End Property
End Class
