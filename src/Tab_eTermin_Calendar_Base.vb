' Single-row record for the eTermin_Calendar table that reads, inserts, updates and deletes
' against MySQL or Access, chosen per call by dbAdressen.IsMySQL. Each public operation dispatches
' to a provider-specific method that gets a connection, builds the SQL, runs it inside Using
' blocks and reports success as a Boolean; exceptions go to msgError and are not rethrown. Reads
' set NoMatch and let ReadData copy a row into CalendarID and CalendarName, while Insert and
' Update write those two properties back, so callers set or read the properties around each call.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public MustInherit Class Tab_eTermin_Calendar_Base
	Public Property DBGrp() As String = "ADRESSEN"
	Public Property TableName() As String = "eTermin_Calendar"
	''' <summary>
	''' False on a fresh object; each provider read sets it True first and only ReadData clears it
	''' when a row is found.
	''' </summary>
	Public Property NoMatch() As Boolean = False
	''' <summary>
	''' Nothing for an Int32 is 0, so a new record has CalendarID 0 until it is set or read.
	''' </summary>
	Public Property CalendarID() As Int32 = Nothing
	Public Property CalendarName() As String = ""

	Public Sub New()
		DB_Check_Init(DBGrp)
	End Sub

	Public Sub New(_CalendarID As Integer)
		Dim ErrLoc As String = "Sub Tab_eTermin_Calendar.new "
		Try
			DB_Check_Init(DBGrp)
			CalendarID = _CalendarID
			Dim sFilter As String = "CalendarID" & " = " & CalendarID
			ReadByFilter(sFilter, "")
		Catch ex As Exception
			' ReadByFilter handles its own errors, so this catch is reached mainly when
			' DB_Check_Init throws; the record is then marked as not found.
			NoMatch = True
			msgError(ex, "")
		End Try
	End Sub

	''' <summary>
	''' Overwrites CalendarID before reading, so on no match the object keeps the requested ID while
	''' CalendarName keeps its previous value.
	''' </summary>
	Public Function Read(_CalendarID As Integer) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Read "
		Try
			CalendarID = _CalendarID
			Dim sFilter As String = "CalendarID" & " = " & CalendarID
			ReadByFilter(sFilter, "")
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.ReadByFilter " & sFilter
		Try
			If dbAdressen.IsMySQL Then
				ReadByFilterMySQL(sFilter, sOrderBy)
			Else
				ReadByFilterAccess(sFilter, sOrderBy)
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.ReadByFilterAccess " & sFilter
		Try
			' Set before anything can fail, so a missing connection or an exception leaves the
			' record marked as not found.
			NoMatch = True
			Dim conny = dbAdressen.GetConnOleDB
			If Not IsNothing(conny) Then
				' The Using block disposes the connection obtained above when the read ends.
				Using conny
					Dim sSQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
					Using CMD = New OleDbCommand(sSQL, conny)
						Try
							conny.Open()
							Dim dr As OleDbDataReader = CMD.ExecuteReader()
							ReadData(dr)
							conny.Close()
						Catch ex As Exception
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Read "
		Try
			NoMatch = True
			Dim conny = dbAdressen.GetConnMySQL
			If Not IsNothing(conny) Then
				Using conny
					Dim sSQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
					Using CMD = New MySqlCommand(sSQL, conny)
						Try
							conny.Open()
							Dim dr As MySqlDataReader = CMD.ExecuteReader()
							ReadData(dr)
							conny.Close()
						Catch ex As Exception
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	''' <summary>
	''' Both ReadData overloads copy the same two columns; a new column has to be added to each of
	''' them.
	''' </summary>
	Public Function ReadData(dr As OleDbDataReader) As Boolean
		Dim ErrLoc As String = "Function Tab_ArtikelTree.ReadData "
		Try
			' Only the first row is consumed; with several matches the sort order passed to
			' ReadByFilter decides which one is loaded.
			If dr.Read Then
				Me.CalendarID = Col_int(dr, "CalendarID")
				Me.CalendarName = Col_Str(dr, "CalendarName", 0)
				NoMatch = False
			Else
				NoMatch = True
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	Public Function ReadData(dr As MySqlDataReader) As Boolean
		Dim ErrLoc As String = "Function Tab_ArtikelTree.ReadData "
		Try
			If dr.Read Then
				Me.CalendarID = Col_int(dr, "CalendarID")
				Me.CalendarName = Col_Str(dr, "CalendarName", 0)
				NoMatch = False
			Else
				NoMatch = True
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return Not Me.NoMatch
	End Function

	''' <summary>
	''' Writes CalendarID explicitly, so the caller supplies the ID first; returns True only if the
	''' provider method ran its statement without an exception.
	''' </summary>
	Public Function Insert() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Insert "
		Dim bOK As Boolean = False
		Try
			If dbAdressen.IsMySQL Then
				bOK = InsertMySQL()
			Else
				bOK = InsertAccess()
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	Private Function InsertAccess() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.InsertAccess "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnOleDB
			If Not IsNothing(conny) Then
				Using conny
					' OleDb binds ? placeholders by position, not by name, so the two parameters
					' must be added in the same order as the columns listed.
					Dim sSQL As String = "INSERT INTO " & TableName & " ([CalendarID], [CalendarName]) " & "VALUES (?, ?)"
					Using CMD = New OleDbCommand(sSQL, conny)
						CMD.Parameters.Add("@CalendarID", OleDbType.Integer).Value = Me.CalendarID
						' Every insert and update path passes the name through c_left with 50, so
						' that limit lives in four places.
						CMD.Parameters.Add("@CalendarName", OleDbType.VarChar).Value = c_left(Me.CalendarName, 50)
						Try
							conny.Open()
							' ExecuteScalar runs the statement; its result is not used.
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							' ConnectionState Closed is 0, so any other state counts as True here
							' and the connection is closed before the error is reported.
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	Private Function InsertMySQL() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.InsertMySQL "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnMySQL
			If Not IsNothing(conny) Then
				Using conny
					' MySqlCommand binds @-named parameters by name, so here the order of the
					' AddWithValue calls does not matter.
					Dim sSQL As String = "INSERT INTO " & TableName & " (`CalendarID`, `CalendarName`) " & "VALUES (@CalendarID, @CalendarName)"
					Using CMD = New MySqlCommand(sSQL, conny)
						CMD.Parameters.AddWithValue("@CalendarID", Me.CalendarID)
						CMD.Parameters.AddWithValue("@CalendarName", c_left(Me.CalendarName, 50))
						Try
							conny.Open()
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	''' <summary>
	''' The WHERE clause uses the current CalendarID, which SET also writes, so Update cannot change
	''' a row's key: after loading ID 5 and setting CalendarID to 7, it targets row 7. Returns True
	''' even when no row matches.
	''' </summary>
	Public Function Update() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Update "
		Dim bOK As Boolean = False
		Try
			If dbAdressen.IsMySQL Then
				bOK = UpdateMySQL()
			Else
				bOK = UpdateAccess()
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	''' <summary>
	''' Public, unlike UpdateMySQL, so calling it directly skips the IsMySQL check.
	''' </summary>
	Public Function UpdateAccess() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Update "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnOleDB
			If Not IsNothing(conny) Then
				Using conny
					' The ID goes into WHERE as literal text and is bound again as the first ? in
					' SET, so parameter order must follow the SET list.
					Dim sSQL As String = "UPDATE " & TableName & " SET " & " [CalendarID] = ?, [CalendarName] = ? " & " WHERE CalendarID = " & Me.CalendarID
					Using CMD = New OleDbCommand(sSQL, conny)
						CMD.Parameters.Add("@CalendarID", OleDbType.Integer).Value = Me.CalendarID
						CMD.Parameters.Add("@CalendarName", OleDbType.VarChar).Value = c_left(Me.CalendarName, 50)
						Try
							conny.Open()
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	Private Function UpdateMySQL() As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.Update "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnMySQL
			If Not IsNothing(conny) Then
				Using conny
					Dim sSQL As String = "UPDATE " & TableName & " SET " & " `CalendarID`=@CalendarID, `CalendarName`=@CalendarName " &
			" WHERE CalendarID = " & Me.CalendarID
					Using CMD = New MySqlCommand(sSQL, conny)
						CMD.Parameters.AddWithValue("@CalendarID", Me.CalendarID)
						CMD.Parameters.AddWithValue("@CalendarName", c_left(Me.CalendarName, 50))
						Try
							conny.Open()
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	''' <summary>
	''' The filter goes to SQL_GetDelStr unchanged; the result is True whenever the statement runs,
	''' however many rows it removes.
	''' </summary>
	Public Function DeleteByFilter(sFilter As String) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.DeleteByFilter "
		Dim bOK As Boolean = False
		Try
			If dbAdressen.IsMySQL Then
				bOK = DeleteByFilterMySQL(sFilter)
			Else
				bOK = DeleteByFilterAccess(sFilter)
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	Private Function DeleteByFilterAccess(sFilter As String) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.DeleteByFilterMySQL "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnOleDB
			If Not IsNothing(conny) Then
				Using conny
					Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
					Using CMD = New OleDbCommand(sSQL, conny)
						Try
							conny.Open()
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

	Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
		Dim ErrLoc As String = "Function Tab_eTermin_Calendar.DeleteByFilterAccess "
		Dim bOK As Boolean = False
		Try
			Dim conny = dbAdressen.GetConnMySQL
			If Not IsNothing(conny) Then
				Using conny
					Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
					Using CMD = New MySqlCommand(sSQL, conny)
						Try
							conny.Open()
							CMD.ExecuteScalar()
							conny.Close()
							bOK = True
						Catch ex As Exception
							If conny.State Then conny.Close()
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try
		Return bOK
	End Function

End Class
