''' <summary>
''' Makes a Windows Forms label blink by toggling its visibility on each 500 ms timer tick.
''' StartBlinking sets a bold Tahoma font and starts the timer; StopBlinking stops it, restores bold
''' and forces visibility; Dispose stops and releases the timer.
''' </summary>
Friend Class FTBlinkingLabel
    Inherits System.Windows.Forms.Label

    Private WithEvents m_timer As New Timer
    Public Sub StartBlinking()
        Me.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        m_timer.Start()
    End Sub

    Public Property Bold()
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal v)
            If v Then
                Me.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
            Else
                Me.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
            End If

        End Set
    End Property


    Public Sub StopBlinking()
        m_timer.Stop()
        Me.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        ' Without this, the label could stay hidden if the last tick toggled it off.
        Me.Visible = True
    End Sub

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timer.Tick
        Me.Visible = Not Me.Visible
    End Sub

    Public Sub New()
        MyBase.New()
        m_timer.Interval = 500
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            m_timer.Stop()
            m_timer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
