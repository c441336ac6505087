Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' The main window's scheduled syncs (ReadyRunSync, TimerAutoSync_Tick) and the device-mode rules of the tray
''' and Actions menus, Safely Remove and the tray's left click.
''' </summary>
Public Class ScheduleAndTrayTests

    ''' <summary>
    ''' Looks up a non-public instance method of FTMainForm by name and invokes it on the form,
    ''' returning its result as Object, so a Boolean result reaches Assert.True through late
    ''' binding. A name that is not found makes GetMethod return Nothing and the Invoke throw, and
    ''' an overloaded name makes GetMethod throw.
    ''' </summary>
    Private Shared Function Run(ByVal form As FTMainForm, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(FTMainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    ''' <summary>Starts the main form and makes the test drive its active drive, as a click in the drive menu does.</summary>
    Private Shared Function StartOn(ByVal drive As TestDrive) As FTMainForm
        Dim form As FTMainForm = StartProgram()
        ' OnDriveSelected needs the drive in the drive menu, so the wait comes first; the menu
        ' item built here carries the test drive's FTDrive in its Tag, as the menu's own items do.
        WaitForDrive(form, drive)
        Run(form, "OnDriveSelected", New ToolStripMenuItem With {.Tag = drive.Drive}, EventArgs.Empty)
        Return form
    End Function

    ''' <summary>A daily, weekly (every day ticked) or monthly schedule with its first time (and day) at "at".</summary>
    Private Shared Sub SetSchedule(ByVal kind As String, ByVal at As Date)
        ' Writes to the default settings instance and saves it, so the schedule stays in place for
        ' forms started later in the same process.
        With SettingsFormSettings.Default
            ' Every other update mode is switched off, so only the chosen kind can match.
            .UpdateInstantly = False
            .UpdateManually = False
            .UpdateHourly = False
            .UpdateDaily = (kind = "daily")
            .UdateWeekly = (kind = "weekly")
            .UpdateMonthly = (kind = "monthly")
            ' Monthly takes the day of the month, so a date on the 14th gives 14; daily and weekly
            ' get 1.
            .EveryLeft = If(kind = "monthly", at.Day, 1)
            ' Time1 and TimeMonth both take the same moment, whichever of them the chosen kind
            ' reads.
            .Time1 = at
            .TimeMonth = at
            ' Only the first of the three times is switched on.
            .Time1Bool = True
            .Time2Bool = False
            .Time3Bool = False
            ' Only Monday is ticked here; the other weekdays keep whatever was saved before.
            .Mon = True
            .Save()
        End With
    End Sub

    <Fact>
    Public Sub ReadyRunSyncTakesTheDailyTimeAndTheWeeklyDaysToTheMinute()
        Using drive As New TestDrive, form As New FTMainForm
            ' A Monday at 8:30:40, while the daily time below is 8:30:00, so the 40 seconds must
            ' not prevent a match.
            Dim monday As New Date(2026, 12, 14, 8, 30, 40)
            SetSchedule("daily", monday.Date.AddHours(8).AddMinutes(30))
            Assert.True(Run(form, "ReadyRunSync", True, monday, monday))
            ' One minute later no longer matches.
            Assert.False(Run(form, "ReadyRunSync", True, monday.AddMinutes(1), monday))
            ' With False as the first argument the same moment gives no match.
            Assert.False(Run(form, "ReadyRunSync", False, monday, monday))
            SetSchedule("weekly", monday)
            Assert.True(Run(form, "ReadyRunSync", True, monday, monday))
            ' Unticking Monday must turn the same weekly match off.
            With SettingsFormSettings.Default
                .Mon = False
                .Save()
            End With
            Assert.False(Run(form, "ReadyRunSync", True, monday, monday))
        End Using
    End Sub

    <Fact>
    Public Sub TheTimerStartsADailyWeeklyOrMonthlySyncAtItsMinuteAndNotOffIt()
        Using drive As New TestDrive
            ' The drive's schedule is set before the program starts, so no instant run meets the test's own calls.
            SetSchedule("daily", Now.AddHours(2))
            Dim form As FTMainForm = StartOn(drive)
            Try
                ' The assert after this call checks that it leaves the drive established before
                ' any timer tick is tried.
                Run(form, "UpdatePSTSQLInfo", drive.Drive.DrivePlug2SyncID, drive.Root, "test")
                Assert.True(form.IsEstablished(drive.Drive.DrivePlug2SyncID))
                For Each kind As String In {"daily", "weekly", "monthly"}
                    ' The last sync lies a week back, so the weekly rule's days have passed.
                    GetType(FTMainForm).GetField("LastSyncTime", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, Now.AddDays(-7))
                    ' Two hours ahead is off the minute, so the tick must leave the form idle.
                    SetSchedule(kind, Now.AddHours(2))
                    Run(form, "TimerAutoSync_Tick", Nothing, EventArgs.Empty)
                    Assert.False(form.IsBusy, kind & " off its time")
                    ' With under two seconds left in the minute, waiting 2.5 s puts both the saved
                    ' time and the tick's own clock in the next minute; at 10:14:58.9 the wait
                    ' ends near 10:15:01.4.
                    If Now.Second >= 58 Then Threading.Thread.Sleep(2500)
                    SetSchedule(kind, Now)
                    Run(form, "TimerAutoSync_Tick", Nothing, EventArgs.Empty)
                    Assert.True(form.IsBusy, kind & " at its time")
                    ' Each kind's sync must end before the next kind is tried, or IsBusy would
                    ' already be True at the off-time check.
                    Assert.True(PumpUntil(Function() Not form.IsBusy, 30000), kind & " sync did not end")
                Next
            Finally
                ShutDown(form)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheTrayAndActionsItemsFollowTheDeviceMode()
        Using drive As New TestDrive
            Dim form As FTMainForm = StartOn(drive)
            Try
                ' Mode, then Sync now, Stop sync and Safely Remove (a loop image counts as a USB drive).
                For Each row As Object() In {New Object() {FTDeviceMode.device_connected, True, False, True},
                                             New Object() {FTDeviceMode.device_synchronizing, False, True, False},
                                             New Object() {FTDeviceMode.device_disconnected, False, False, False},
                                             New Object() {FTDeviceMode.device_connected_not_ready, False, False, False}}
                    form.SetDeviceMode(CType(row(0), FTDeviceMode))
                    ' The drive menu is listed anew after the mode change, since its first item is
                    ' one of the values checked.
                    Run(form, "ListDrives")
                    Run(form, "TrayMenuStrip_Opening", form.TrayMenuStrip, New CancelEventArgs)
                    Run(form, "ActionsToolStripMenuItem_DropDownOpening", form, EventArgs.Empty)
                    ' Both Sync items take row(1), both Stop items take row(2), Safely Remove and
                    ' the drive menu's first item take row(3); device_synchronizing gives {False,
                    ' True, False, True, False, False}.
                    Dim expected As Boolean() = {CBool(row(1)), CBool(row(2)), CBool(row(1)), CBool(row(2)), CBool(row(3)), CBool(row(3))}
                    Assert.Equal(expected, {form.SyncNowToolStripMenuItem.Enabled, form.StopSyncToolStripMenuItem.Enabled,
                                            form.SyncToolStripMenuItem.Enabled, form.StopSyncToolStripMenuItem1.Enabled,
                                            form.MenuSafeRemove.Enabled, form.btn_netbook.ContextMenuStrip.Items(0).Enabled})
                Next
            Finally
                ShutDown(form)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ALeftClickOnTheTrayIconOpensTheTrayMenu()
        Dim form As FTMainForm = StartProgram()
        Try
            ' The tick is run directly, as the tray's left click would start it.
            Run(form, "PopupMenuTimer_Tick", form.PopupMenuTimer, EventArgs.Empty)
            Assert.True(form.TrayMenuStrip.Visible)
            ' Closes the menu so it does not stay open into ShutDown.
            form.TrayMenuStrip.Close()
        Finally
            ShutDown(form)
        End Try
    End Sub

    <Fact>
    Public Sub SafelyRemoveUnmountsTheActiveDrive()
        Using drive As New TestDrive
            Dim form As FTMainForm = StartOn(drive)
            Try
                Run(form, "MenuSafeRemove_Click", form.MenuSafeRemove, EventArgs.Empty)
                ' The second space-separated field of a /proc/mounts line is the mount point, so
                ' no line may name the drive's root there.
                Assert.DoesNotContain(File.ReadAllLines("/proc/mounts"), Function(line) line.Split(" "c)(1) = drive.Root)
            Finally
                ShutDown(form)
            End Try
        End Using
    End Sub

End Class
