' Extends the main form with a read-only check for whether Windows is Vista or later.
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.Synchronization


Partial Public Class FTMainForm
    Inherits System.Windows.Forms.Form

#Region "Public"
#End Region

#Region "Private"
#End Region

#Region "Properties"
    Public ReadOnly Property IsVistaOrLater() As Boolean
        Get
            ' Vista reports major version 6, while XP and 2000 report 5.
            Return Environment.OSVersion.Version.Major > 5
        End Get
    End Property
#End Region

End Class
