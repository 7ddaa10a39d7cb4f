Option Strict Off
Option Explicit On

''' <summary>
''' Members of the main window that its other pieces call: the check box states, the host and
''' theatre clean-up, the morale captions and the game master's authorization.
''' </summary>
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Public Enum toggled
		toggledDown = 0
		toggledUp = 1
	End Enum

	''' <summary>
	''' Removes the characters a host or theatre entry may not hold: those not allowed in a file
	''' name (the theatre names archived log files) and the quote, because the theatre is put into
	''' SQL text unescaped in several places.
	''' </summary>
	Private Function strCleanUp(ByVal str As String) As String
		Dim c As Char
		For Each c In "\/:*?""<>|'"
			str = Replace(str, c, "")
		Next
		' Replace gives Nothing for an empty text; under Mono a TextBox set to Nothing raises TextChanged again.
		Return str & ""
	End Function

	''' <summary>
	''' Caption of a morale level, MORALE_DESPERATE (0) to MORALE_EXCELLENT (4) of modSupply; any
	''' other value gives "".
	''' </summary>
	Private Function getMoraleText(ByVal intMorale As Integer) As String
		Select Case intMorale
			Case MORALE_EXCELLENT
				Return "Excellent"
			Case MORALE_HIGH
				Return "High"
			Case MORALE_AVERAGE
				Return "Average"
			Case MORALE_POOR
				Return "Poor"
			Case MORALE_DESPERATE
				Return "Desperate"
			Case Else
				Return ""
		End Select
	End Function

	''' <summary>
	''' Guards the game master's jobs (Advance Clock, Flush Database, Remove In Progress) on the
	''' profile's database: allowed when the profile's connection works now (the silent connection
	''' test). The answer is kept in basMain.isAuthorized.
	''' </summary>
	Private Function isAuthorizationAllowed(ByVal item As Integer) As Boolean
		basMain.isAuthorized = (TestDBconnection(item, BuildConnectionString(item), True) = DB_Connect_Yes)
		Return basMain.isAuthorized
	End Function

End Class
