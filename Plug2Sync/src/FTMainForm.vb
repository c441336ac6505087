' Declares the controls, timers and state fields of the application's main Windows Forms window.
' The menu items, tray icon, list view, progress bar and timers are Friend WithEvents fields, so
' any handler declared with a Handles clause is attached as soon as a field is assigned. Dispose
' releases the components container before the base form disposes its controls. The other fields
' hold the active drive, device mode, sync status and last sync time, a native declaration for
' restart registration, two window message constants, and two WithEvents sync agents, one for
' Outlook items and one for files.
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Threading


Imports Microsoft.Office.Interop.Outlook


Imports JaldaRel.CustomUI
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.OutlookFilters
Imports JaldaRel.DriveDatabase
Imports JaldaRel.Log
Imports JaldaRel.Database
Imports JaldaRel.Helpers
Imports JaldaRel.Helpers_Sharp
Imports JaldaRel.Utils
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.FileSynchronization
Imports JaldaRel.Licensing.Wrapper

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> Partial Public Class FTMainForm
	Inherits System.Windows.Forms.Form

#Region "Update and components"
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Assigning a new control to any of these WithEvents fields detaches Handles-based handlers
	''' from the old control and attaches them to the new one.
	''' </summary>
	Friend WithEvents pnl_locations As System.Windows.Forms.Panel
	Friend WithEvents main_menu As System.Windows.Forms.MenuStrip
	Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ActionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnu_help As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents btn_netbook As JaldaRel.CustomUI.FTSplitButton
	Friend WithEvents split As System.Windows.Forms.Label
	Friend WithEvents device_name_caption As System.Windows.Forms.Label
	Friend WithEvents device_last_sync_caption As System.Windows.Forms.Label
	Friend WithEvents hint As FTBlinkingLabel
	Friend WithEvents gradient_panel As FTGradientPanel
    Friend WithEvents sync_progress As System.Windows.Forms.ProgressBar
    Friend WithEvents AllFolders As FTListView
	Friend WithEvents pic_wait As System.Windows.Forms.PictureBox
    Friend WithEvents MenuSafeRemove1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowIconInTrayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenPlug2SyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep1ToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemovePlug2SyncIconToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep2ToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StopSyncToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep1ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseminimizeToTrayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopSyncToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep1ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RightSyncNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftSyncNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Plug2SynchelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep1ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReportAProblemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActivateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sep2ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch these controls
    ''' without Invoke.
    ''' </summary>
    Friend WithEvents TimerPathChecker As System.Windows.Forms.Timer
    Friend WithEvents TimerAutoSync As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSafeRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents device_status_caption As System.Windows.Forms.Label
    Friend WithEvents LabelInstantMode As System.Windows.Forms.Label
    Friend WithEvents PopupMenuTimer As System.Windows.Forms.Timer
    Friend WithEvents TimerSaveSettings As System.Windows.Forms.Timer
    Friend WithEvents TimerDelayedLoad As System.Windows.Forms.Timer
    Friend WithEvents TimerSwitchImmediateMode As System.Windows.Forms.Timer

    ''' <summary>
    ''' When disposing is True the call comes from Dispose(), and managed components are released.
    ''' When it is False the call comes from the finalizer, and those objects may already be
    ''' finalized, so they are left alone.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs last so the base Form still disposes its child controls and window handle after the
        ' components container is released.
        MyBase.Dispose(disposing)
    End Sub
#End Region


#Region "Fields"

    '
    ' Last Index of Locations.
    '
    Private WithEvents TrayIcon As ClassIconTray

    '
    'Storage for currently selected drive
    '
    Private WithEvents DriveWatcher As JaldaRel.Utils.DriveMonitor.FTDriveWatcher
    ''' <summary>
    ''' A plain field with no WithEvents, so FTDrive events are not wired to this form through
    ''' Handles.
    ''' </summary>
    Private _ActiveDrive As FTDrive

    Private LastTrayIconClickPoint As Point

    Private WithEvents DeletionWarningForm As FTDeletionWarningForm
    Private CurrentDeviceMode As FTDeviceMode
    Private SyncStatus As FTMainSync.FTSyncStatus
    Private DriveExtension As String
    ''' <summary>
    ''' Holds DateTime.MinValue until it is first assigned, which can be tested to mean that no sync
    ''' has been recorded yet.
    ''' </summary>
    Private LastSyncTime As DateTime
    ''' <summary>
    ''' Defaults to False, and nothing here sets it.
    ''' </summary>
    Private SyncStarted As Boolean


    ''' <summary>
    ''' Declare Auto binds the Unicode entry point on current Windows. The native call returns an
    ''' HRESULT, and 0 means the registration succeeded. A dwFlags value of 0 asks for a restart in
    ''' every supported case.
    ''' </summary>
    Public Declare Auto Function RegisterApplicationRestart Lib "kernel32.dll" _
            Alias "RegisterApplicationRestart" (ByVal pszCommandline _
            As String, ByVal dwFlags As Integer) As UInteger

    ''' <summary>
    ''' 274 decimal is &amp;H112.
    ''' </summary>
    Private Const WM_SYSCOMMAND As Integer = 274 '(&H112) Screen saver and monitor power messages 
    ''' <summary>
    ''' This value arrives as the wParam of a WM_SYSCOMMAND message. Windows uses the low four bits
    ''' of that wParam itself, so &amp;HF020 should be matched after masking with &amp;HFFF0.
    ''' </summary>
    Private Const SC_MINIMIZE As Integer = 61472 '(&HF020) Sent when the user selects the minimize the window. 

    ''' <summary>
    ''' Setting this field to Nothing detaches every Handles-based handler from the previous Outlook
    ''' agent.
    ''' </summary>
    Private WithEvents _ImmediateOutlookSyncAgent As JaldaRel.Synchronization.FTSyncAgent

    ''' <summary>
    ''' The file agent is held separately from the Outlook agent, so each can be replaced or
    ''' released without affecting the other's event wiring.
    ''' </summary>
    Private WithEvents _ImmediateFileSyncAgent As JaldaRel.ImmediateSynchronization_Files.FTFileSyncAgent

#End Region

End Class
