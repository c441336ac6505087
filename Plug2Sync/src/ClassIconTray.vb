' Drives an animated tray icon by raising ChangeIcon with a frame index; subscribers turn the
' index into a picture, since the Image array is never filled here. Init creates a 175 ms timer
' and calls SetIcon(0), which raises index 0 and keeps the timer off. SetIcon(1) starts the timer,
' and each tick raises the counter i and then advances it, wrapping over 12 frames. Any other
' SetIcon value raises that value once and stops the timer. Init must run first, because SetIcon
' and Animate use the timer it creates.
Imports JaldaRel.Log
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClassIconTray

    #Region "Global variables"

    Private m_animationIcons As Collection
    ''' <summary>
    ''' Image(11) gives 12 slots (0 to 11), and only its Length is read, to set where the tick
    ''' counter wraps.
    ''' </summary>
    Private Image(11) As Icon
    Private Start As Boolean = False

    Private WithEvents Timer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Holds the next frame index raised on a tick; stopping the timer does not reset it, so a
    ''' restarted animation resumes mid-cycle.
    ''' </summary>
    Private i As Int16 = 0

    #End Region

    #Region "Public Methods"

    ''' <summary>
    ''' Class initialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()

        Try
            Timer = New System.Windows.Forms.Timer
            Timer.Enabled = False
            ' 175 ms per frame, so a full 12-frame cycle takes about 2.1 seconds.
            Timer.Interval = 175

            SetIcon(IconType.Default)

        Catch ex As Exception
            FTLog.Error(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Set ClassIconTray icon; value 1 starts the animation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetIcon(ByVal Value As Int16)

        Try
            If Value = 1 Then
                Animate()
            Else
                RaiseEvent ChangeIcon(Value)
                Timer.Enabled = False
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)

        End Try

    End Sub

    #End Region

    #Region "Private Methods"

    ''' <summary>
    ''' Start the icon animation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Animate()

        Try
            Dim Index As Int16 = 0
            Timer.Enabled = True

        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Rethrowing makes SetIcon's own Catch log a second message for the same failure.
            Throw New Exception("Error have been already logged in ClassIconTray_Animate()")

        End Try

    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick

        Try
            RaiseEvent ChangeIcon(i)
            i += 1
            ' Example: after index 11 is raised, i becomes 12, which equals Image.Length, so the
            ' next tick raises 0.
            If i = Image.Length Then
                i = 0
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)

        End Try

    End Sub

    #End Region

    #Region "Types"

    Public Enum IconType As Integer
        [Default] = 0
    End Enum

    #End Region

    #Region "Events"

    Public Event ChangeIcon(ByVal icon As Integer)
    Public Delegate Sub ChangeIconEventHandler1(ByVal icon As Integer)

    #End Region

End Class
