''' <summary>
''' Passes filter and optional sort order straight to the base list constructor, which loads Items.
''' </summary>
Public Class Tab_eTermin_CalendarList
	Inherits Tab_eTermin_CalendarList_Base

	Public Sub New(sFilter As String, Optional sOrderBy As String = "")
		MyBase.New(sFilter, sOrderBy)
	End Sub

End Class
