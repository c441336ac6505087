''' <summary>
''' Holds a left and a right Redemption message store plus the session for the right one, all set
''' once through the constructor.
''' </summary>
Public Class FTPlug2SyncStore
	Public Property LeftStore As Redemption.RDOStore
	Public Property RightStore As Redemption.RDOStore
	Public Property RightSession As Redemption.RDOSession
	Public Sub New(ByRef _LeftStore As Redemption.RDOStore, _RightStore As Redemption.RDOStore, _RightSession As Redemption.RDOSession)
		Me._LeftStore = _LeftStore
		Me._RightStore = _RightStore
		Me._RightSession = _RightSession
	End Sub

End Class
