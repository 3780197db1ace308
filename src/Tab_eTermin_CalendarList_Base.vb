''' <summary>
''' Loads rows of eTermin_Calendar into Items as Tab_eTermin_Calendar objects, from MySQL or Access
''' depending on dbAdressen.IsMySQL. The constructor runs DB_Check_Init and then Fill. Fill picks
''' the provider, the private builder assembles a SELECT with an optional WHERE and ORDER BY, and
''' the matching _U method runs it and appends one record per row. OK holds the result of the last
''' Fill, and errors go to msgError without being rethrown.
''' </summary>
Public MustInherit Class Tab_eTermin_CalendarList_Base
	Public Property DBGrp() As String = "ADRESSEN"
	Public Property OK() As Boolean = False
	''' <summary>
	''' Each entry is a new Tab_eTermin_Calendar, whose parameterless constructor also runs
	''' DB_Check_Init.
	''' </summary>
	Public Property Items() As New List(Of Tab_eTermin_Calendar)

	Public Sub New(sFilter As String, Optional sOrderBy As String = "")
		Dim ErrLoc As String = "Sub Tab_eTermin_CalendarList.new " & sFilter

		Try
			' Property initialisers run before this body, so DBGrp already holds "ADRESSEN" here.
			DB_Check_Init(DBGrp)
			Me.Fill(sFilter, sOrderBy)

		Catch ex As Exception
			msgError(ex, "")
		End Try
	End Sub

	Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_CalendarList.Fill "
		Dim rc As Boolean = False
		Try
			If dbAdressen.IsMySQL Then
				rc = Fill_MySQL(sFilter, sOrderBy)
			Else
				rc = Fill_Access(sFilter, sOrderBy)
			End If
			' OK is only written when nothing throws, so it keeps its earlier value if the IsMySQL
			' check itself fails.
			OK = rc
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return rc
	End Function

	Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_CalendarList.Fill " & sFilter
		Dim rc As Boolean = False
		Try
			Me.OK = False
			Me.Items.Clear()
			' With filter "CalendarID = 5" and order "CalendarName" this yields SELECT
			' `CalendarID`, `CalendarName`  FROM eTermin_Calendar  WHERE CalendarID = 5 ORDER BY
			' CalendarName; the filter text is inserted as given.
			Dim sSQL As String = "SELECT `CalendarID`, `CalendarName` " & " FROM eTermin_Calendar "
			If c_len(sFilter) Then
				sSQL = sSQL & " WHERE " & sFilter
			End If
			' Len of an empty order string is 0, which counts as False, so no ORDER BY is added.
			If Len(sOrderBy) Then
				sSQL = sSQL & " ORDER BY " & sOrderBy
			End If
			rc = Fill_MySQL_U(sSQL)
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return rc
	End Function

	''' <summary>
	''' Does not clear Items, so a direct call appends to what is already there; returns True when
	''' the query succeeds even with zero rows, and False when no connection is returned.
	''' </summary>
	Public Function Fill_MySQL_U(SQL As String) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_CalendarList.Fill_U "
		Dim rc As Boolean = False
		Try
			Dim dt = New DataTable
			Dim conny = dbAdressen.getConnMySQL
			If Not IsNothing(conny) Then
				If DT_FromSQL_MySQL(conny, dt, SQL, "eTermin_Calendar", "eTermin_Calendar") Then
					For Each dr In dt.Rows
						Dim oRec = New Tab_eTermin_Calendar()
						oRec.CalendarID = c_int(dr("CalendarID"))
						oRec.CalendarName = c_str(dr("CalendarName"))
						Me.Items.Add(oRec)
					Next
					rc = True
				End If
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return rc
	End Function

	Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_CalendarList.Fill_Access " & sFilter
		Dim rc As Boolean = False
		Try
			Me.OK = False
			Me.Items.Clear()
			Dim sSQL As String = "SELECT [CalendarID], [CalendarName] " & " FROM eTermin_Calendar "
			If c_len(sFilter) Then
				sSQL = sSQL & " WHERE " & sFilter
			End If
			If Len(sOrderBy) Then
				sSQL = sSQL & " ORDER BY " & sOrderBy
			End If
			rc = Fill_Access_U(sSQL)
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return rc
	End Function

	Public Function Fill_Access_U(SQL As String) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_CalendarList.Fill_Access_U "
		Dim rc As Boolean = False
		Try
			Dim dt = New DataTable
			Dim conny = dbAdressen.getConnOleDB
			If Not IsNothing(conny) Then
				If DT_FromSQL_Access(conny, dt, SQL, "eTermin_Calendar", "eTermin_Calendar") Then
					For Each dr In dt.Rows
						Dim oRec = New Tab_eTermin_Calendar()
						oRec.CalendarID = c_int(dr("CalendarID"))
						oRec.CalendarName = c_str(dr("CalendarName"))
						Me.Items.Add(oRec)
					Next
					rc = True
				End If
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return rc
	End Function
End Class
