''' <summary>
''' Calendar record; the ID constructor runs the base parameterless constructor implicitly, then
''' loads that row.
''' </summary>
Public Class Tab_eTermin_Calendar
	Inherits Tab_eTermin_Calendar_Base
	Public Sub New()
	End Sub

	Public Sub New(_CalendarID As Integer)
		Try
			CalendarID = _CalendarID
			ReadByFilter("CalendarID = " & CalendarID, "")
		Catch ex As Exception
			msgError(ex, "")
		End Try
	End Sub
End Class
