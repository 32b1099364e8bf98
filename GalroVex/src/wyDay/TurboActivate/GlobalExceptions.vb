' Exceptions for specific activation failures. Each has only a parameterless constructor that
' passes a fixed message to TurboActivateException.
Namespace wyDay.TurboActivate
	Public Class AccountCanceledException
		Inherits TurboActivateException

		Public Sub New()
			MyBase.New("Can't activate because the LimeLM account is cancelled.")
		End Sub
	End Class

	Public Class PkeyRevokedException
		Inherits TurboActivateException

		Public Sub New()
			MyBase.New("The product key has been revoked.")
		End Sub
	End Class

	''' <summary>
	''' Unlike the others, this message is about reaching the servers rather than the state of the
	''' account, key or activation.
	''' </summary>
	Public Class InternetException
		Inherits TurboActivateException

		Public Sub New()
			MyBase.New("Connection to the servers failed.")
		End Sub
	End Class

	Public Class NotActivatedException
		Inherits TurboActivateException

		Public Sub New()
			MyBase.New("The product needs to be activated.")
		End Sub
	End Class
End Namespace
