Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of AnlagenTypen, read from MySQL or Access as dbAdressen.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_AnlagenTypenList_Base
    ''' <summary>
    ''' DBGrp only names the group that the constructor initialises through DB_Check_Init. The
    ''' queries themselves always go through dbAdressen, whatever this holds.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' OK holds the outcome of the last Fill. It stays False when the query fails or anything in
    ''' the chain throws.
    ''' </summary>
    Public Property OK As Boolean = False
    ''' <summary>
    ''' The list object is created once and is never replaced, so a reference a caller holds sees
    ''' the rows of later fills.
    ''' </summary>
    Public Property Items As New List(Of Tab_AnlagenTypen)

    ''' <summary>
    ''' The constructor loads at once. An exception from DB_Check_Init or Fill is reported and
    ''' swallowed, so callers must test OK instead of expecting an exception.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' sFilter and sOrderBy go into the SQL unchanged, so they must use the active dialect's quoting
    ''' (backticks for MySQL, brackets for Access). An empty filter loads every row.
    ''' </summary>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            ' OK is reset first so that a failure later in the method cannot leave the result of
            ' an earlier call standing.
            OK = False
            ' Clearing comes before the query, so a failed query leaves an empty list instead of
            ' stale rows.
            Items.Clear()
            Dim SQL As String
            ' Both statements list the same 122 columns (AnlTypeID, AnlTypeBez, 60 system captions
            ' and 60 measurement captions) and differ only in quoting. A new column must be added
            ' to both statements and to AddRows.
            If dbAdressen.IsMySQL Then
                SQL = "SELECT `AnlTypeID`, `AnlTypeBez`, `AnlFld01`, `AnlFld02`, `AnlFld03`, `AnlFld04`, `AnlFld05`, `AnlFld06`, `AnlFld07`, `AnlFld08`, `AnlFld09`, `AnlFld10`, `AnlFld11`, `AnlFld12`, `AnlFld13`, `AnlFld14`, `AnlFld15`, `AnlFld16`, `AnlFld17`, `AnlFld18`, `AnlFld19`, `AnlFld20`, `AnlFld21`, `AnlFld22`, `AnlFld23`, `AnlFld24`, `AnlFld25`, `AnlFld26`, `AnlFld27`, `AnlFld28`, `AnlFld29`, `AnlFld30`, `AnlFld31`, `AnlFld32`, `AnlFld33`, `AnlFld34`, `AnlFld35`, `AnlFld36`, `AnlFld37`, `AnlFld38`, `AnlFld39`, `AnlFld40`, `AnlFld41`, `AnlFld42`, `AnlFld43`, `AnlFld44`, `AnlFld45`, `AnlFld46`, `AnlFld47`, `AnlFld48`, `AnlFld49`, `AnlFld50`, `AnlFld51`, `AnlFld52`, `AnlFld53`, `AnlFld54`, `AnlFld55`, `AnlFld56`, `AnlFld57`, `AnlFld58`, `AnlFld59`, `AnlFld60`, `MesswFld01`, `MesswFld02`, `MesswFld03`, `MesswFld04`, `MesswFld05`, `MesswFld06`, `MesswFld07`, `MesswFld08`, `MesswFld09`, `MesswFld10`, `MesswFld11`, `MesswFld12`, `MesswFld13`, `MesswFld14`, `MesswFld15`, `MesswFld16`, `MesswFld17`, `MesswFld18`, `MesswFld19`, `MesswFld20`, `MesswFld21`, `MesswFld22`, `MesswFld23`, `MesswFld24`, `MesswFld25`, `MesswFld26`, `MesswFld27`, `MesswFld28`, `MesswFld29`, `MesswFld30`, `MesswFld31`, `MesswFld32`, `MesswFld33`, `MesswFld34`, `MesswFld35`, `MesswFld36`, `MesswFld37`, `MesswFld38`, `MesswFld39`, `MesswFld40`, `MesswFld41`, `MesswFld42`, `MesswFld43`, `MesswFld44`, `MesswFld45`, `MesswFld46`, `MesswFld47`, `MesswFld48`, `MesswFld49`, `MesswFld50`, `MesswFld51`, `MesswFld52`, `MesswFld53`, `MesswFld54`, `MesswFld55`, `MesswFld56`, `MesswFld57`, `MesswFld58`, `MesswFld59`, `MesswFld60` FROM AnlagenTypen "
            Else
                SQL = "SELECT [AnlTypeID], [AnlTypeBez], [AnlFld01], [AnlFld02], [AnlFld03], [AnlFld04], [AnlFld05], [AnlFld06], [AnlFld07], [AnlFld08], [AnlFld09], [AnlFld10], [AnlFld11], [AnlFld12], [AnlFld13], [AnlFld14], [AnlFld15], [AnlFld16], [AnlFld17], [AnlFld18], [AnlFld19], [AnlFld20], [AnlFld21], [AnlFld22], [AnlFld23], [AnlFld24], [AnlFld25], [AnlFld26], [AnlFld27], [AnlFld28], [AnlFld29], [AnlFld30], [AnlFld31], [AnlFld32], [AnlFld33], [AnlFld34], [AnlFld35], [AnlFld36], [AnlFld37], [AnlFld38], [AnlFld39], [AnlFld40], [AnlFld41], [AnlFld42], [AnlFld43], [AnlFld44], [AnlFld45], [AnlFld46], [AnlFld47], [AnlFld48], [AnlFld49], [AnlFld50], [AnlFld51], [AnlFld52], [AnlFld53], [AnlFld54], [AnlFld55], [AnlFld56], [AnlFld57], [AnlFld58], [AnlFld59], [AnlFld60], [MesswFld01], [MesswFld02], [MesswFld03], [MesswFld04], [MesswFld05], [MesswFld06], [MesswFld07], [MesswFld08], [MesswFld09], [MesswFld10], [MesswFld11], [MesswFld12], [MesswFld13], [MesswFld14], [MesswFld15], [MesswFld16], [MesswFld17], [MesswFld18], [MesswFld19], [MesswFld20], [MesswFld21], [MesswFld22], [MesswFld23], [MesswFld24], [MesswFld25], [MesswFld26], [MesswFld27], [MesswFld28], [MesswFld29], [MesswFld30], [MesswFld31], [MesswFld32], [MesswFld33], [MesswFld34], [MesswFld35], [MesswFld36], [MesswFld37], [MesswFld38], [MesswFld39], [MesswFld40], [MesswFld41], [MesswFld42], [MesswFld43], [MesswFld44], [MesswFld45], [MesswFld46], [MesswFld47], [MesswFld48], [MesswFld49], [MesswFld50], [MesswFld51], [MesswFld52], [MesswFld53], [MesswFld54], [MesswFld55], [MesswFld56], [MesswFld57], [MesswFld58], [MesswFld59], [MesswFld60] FROM AnlagenTypen "
            End If
            ' The filter is appended as raw SQL. For example, sFilter "`AnlTypeBez` = 'Heizung'"
            ' and sOrderBy "AnlTypeBez" give "... FROM AnlagenTypen  WHERE `AnlTypeBez` =
            ' 'Heizung' ORDER BY AnlTypeBez". The doubled space before WHERE is harmless.
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            ' The dialect is tested again here, and the append method's result becomes OK. Because
            ' Items was cleared above, the append gives the same result as a fresh load.
            OK = If(dbAdressen.IsMySQL, Fill_MySQL_U(SQL), Fill_Access_U(SQL))
        Catch ex As Exception
            msgError(ex, "")
        End Try
        ' The return value always equals OK, so callers may use either.
        Return OK
    End Function

    ''' <summary>
    ''' Takes a complete SELECT with the columns of Fill. True when the query ran, also with no rows.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        ' The query is materialised into a DataTable first, and rows are turned into items only
        ' when DT_FromSQL_MySQL reports success.
        Try
            Dim dt As New DataTable
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()
            ' A missing connection skips the query and ends in False. An empty result still
            ' returns True through AddRows.
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "AnlagenTypen", "AnlagenTypen") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        ' False covers a missing connection, a failed read and an exception. If AddRows throws
        ' part way, the rows it already appended stay in Items.
        Return False
    End Function

    ''' <summary>
    ''' This mirrors Fill_MySQL_U for Access: the connection comes from getConnOleDB, and the SQL
    ''' must use bracket quoting.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            ' The two "AnlagenTypen" arguments are passed exactly as in the MySQL path, so both
            ' dialects fill the DataTable the same way.
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "AnlagenTypen", "AnlagenTypen") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps each DataRow to a new Tab_AnlagenTypen by column name. A column missing from the SELECT
    ''' makes the DataRow indexer throw an ArgumentException, which the calling method catches and
    ''' reports.
    ''' </summary>
    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_AnlagenTypen
            ' AnlTypeID is the only numeric column and goes through c_int. Every other column, all
            ' 120 captions included, goes through c_str.
            it.AnlTypeID = c_int(dr("AnlTypeID"))
            it.AnlTypeBez = c_str(dr("AnlTypeBez"))
            ' Numbered columns use two digits (AnlFld01 … AnlFld60) and map to properties of the
            ' same names. Keep them matched to the SELECT list above.
            it.AnlFld01 = c_str(dr("AnlFld01"))
            it.AnlFld02 = c_str(dr("AnlFld02"))
            it.AnlFld03 = c_str(dr("AnlFld03"))
            it.AnlFld04 = c_str(dr("AnlFld04"))
            it.AnlFld05 = c_str(dr("AnlFld05"))
            it.AnlFld06 = c_str(dr("AnlFld06"))
            it.AnlFld07 = c_str(dr("AnlFld07"))
            it.AnlFld08 = c_str(dr("AnlFld08"))
            it.AnlFld09 = c_str(dr("AnlFld09"))
            it.AnlFld10 = c_str(dr("AnlFld10"))
            it.AnlFld11 = c_str(dr("AnlFld11"))
            it.AnlFld12 = c_str(dr("AnlFld12"))
            it.AnlFld13 = c_str(dr("AnlFld13"))
            it.AnlFld14 = c_str(dr("AnlFld14"))
            it.AnlFld15 = c_str(dr("AnlFld15"))
            it.AnlFld16 = c_str(dr("AnlFld16"))
            it.AnlFld17 = c_str(dr("AnlFld17"))
            it.AnlFld18 = c_str(dr("AnlFld18"))
            it.AnlFld19 = c_str(dr("AnlFld19"))
            it.AnlFld20 = c_str(dr("AnlFld20"))
            it.AnlFld21 = c_str(dr("AnlFld21"))
            it.AnlFld22 = c_str(dr("AnlFld22"))
            it.AnlFld23 = c_str(dr("AnlFld23"))
            it.AnlFld24 = c_str(dr("AnlFld24"))
            it.AnlFld25 = c_str(dr("AnlFld25"))
            it.AnlFld26 = c_str(dr("AnlFld26"))
            it.AnlFld27 = c_str(dr("AnlFld27"))
            it.AnlFld28 = c_str(dr("AnlFld28"))
            it.AnlFld29 = c_str(dr("AnlFld29"))
            it.AnlFld30 = c_str(dr("AnlFld30"))
            it.AnlFld31 = c_str(dr("AnlFld31"))
            it.AnlFld32 = c_str(dr("AnlFld32"))
            it.AnlFld33 = c_str(dr("AnlFld33"))
            it.AnlFld34 = c_str(dr("AnlFld34"))
            it.AnlFld35 = c_str(dr("AnlFld35"))
            it.AnlFld36 = c_str(dr("AnlFld36"))
            it.AnlFld37 = c_str(dr("AnlFld37"))
            it.AnlFld38 = c_str(dr("AnlFld38"))
            it.AnlFld39 = c_str(dr("AnlFld39"))
            it.AnlFld40 = c_str(dr("AnlFld40"))
            it.AnlFld41 = c_str(dr("AnlFld41"))
            it.AnlFld42 = c_str(dr("AnlFld42"))
            it.AnlFld43 = c_str(dr("AnlFld43"))
            it.AnlFld44 = c_str(dr("AnlFld44"))
            it.AnlFld45 = c_str(dr("AnlFld45"))
            it.AnlFld46 = c_str(dr("AnlFld46"))
            it.AnlFld47 = c_str(dr("AnlFld47"))
            it.AnlFld48 = c_str(dr("AnlFld48"))
            it.AnlFld49 = c_str(dr("AnlFld49"))
            it.AnlFld50 = c_str(dr("AnlFld50"))
            it.AnlFld51 = c_str(dr("AnlFld51"))
            it.AnlFld52 = c_str(dr("AnlFld52"))
            it.AnlFld53 = c_str(dr("AnlFld53"))
            it.AnlFld54 = c_str(dr("AnlFld54"))
            it.AnlFld55 = c_str(dr("AnlFld55"))
            it.AnlFld56 = c_str(dr("AnlFld56"))
            it.AnlFld57 = c_str(dr("AnlFld57"))
            it.AnlFld58 = c_str(dr("AnlFld58"))
            it.AnlFld59 = c_str(dr("AnlFld59"))
            ' This is the last system caption. The next block does the same for the 60 measurement
            ' captions.
            it.AnlFld60 = c_str(dr("AnlFld60"))
            it.MesswFld01 = c_str(dr("MesswFld01"))
            it.MesswFld02 = c_str(dr("MesswFld02"))
            it.MesswFld03 = c_str(dr("MesswFld03"))
            it.MesswFld04 = c_str(dr("MesswFld04"))
            it.MesswFld05 = c_str(dr("MesswFld05"))
            it.MesswFld06 = c_str(dr("MesswFld06"))
            it.MesswFld07 = c_str(dr("MesswFld07"))
            it.MesswFld08 = c_str(dr("MesswFld08"))
            it.MesswFld09 = c_str(dr("MesswFld09"))
            it.MesswFld10 = c_str(dr("MesswFld10"))
            it.MesswFld11 = c_str(dr("MesswFld11"))
            it.MesswFld12 = c_str(dr("MesswFld12"))
            it.MesswFld13 = c_str(dr("MesswFld13"))
            it.MesswFld14 = c_str(dr("MesswFld14"))
            it.MesswFld15 = c_str(dr("MesswFld15"))
            it.MesswFld16 = c_str(dr("MesswFld16"))
            it.MesswFld17 = c_str(dr("MesswFld17"))
            it.MesswFld18 = c_str(dr("MesswFld18"))
            it.MesswFld19 = c_str(dr("MesswFld19"))
            it.MesswFld20 = c_str(dr("MesswFld20"))
            it.MesswFld21 = c_str(dr("MesswFld21"))
            it.MesswFld22 = c_str(dr("MesswFld22"))
            it.MesswFld23 = c_str(dr("MesswFld23"))
            it.MesswFld24 = c_str(dr("MesswFld24"))
            it.MesswFld25 = c_str(dr("MesswFld25"))
            it.MesswFld26 = c_str(dr("MesswFld26"))
            it.MesswFld27 = c_str(dr("MesswFld27"))
            it.MesswFld28 = c_str(dr("MesswFld28"))
            it.MesswFld29 = c_str(dr("MesswFld29"))
            it.MesswFld30 = c_str(dr("MesswFld30"))
            it.MesswFld31 = c_str(dr("MesswFld31"))
            it.MesswFld32 = c_str(dr("MesswFld32"))
            it.MesswFld33 = c_str(dr("MesswFld33"))
            it.MesswFld34 = c_str(dr("MesswFld34"))
            it.MesswFld35 = c_str(dr("MesswFld35"))
            it.MesswFld36 = c_str(dr("MesswFld36"))
            it.MesswFld37 = c_str(dr("MesswFld37"))
            it.MesswFld38 = c_str(dr("MesswFld38"))
            it.MesswFld39 = c_str(dr("MesswFld39"))
            it.MesswFld40 = c_str(dr("MesswFld40"))
            it.MesswFld41 = c_str(dr("MesswFld41"))
            it.MesswFld42 = c_str(dr("MesswFld42"))
            it.MesswFld43 = c_str(dr("MesswFld43"))
            it.MesswFld44 = c_str(dr("MesswFld44"))
            it.MesswFld45 = c_str(dr("MesswFld45"))
            it.MesswFld46 = c_str(dr("MesswFld46"))
            it.MesswFld47 = c_str(dr("MesswFld47"))
            it.MesswFld48 = c_str(dr("MesswFld48"))
            it.MesswFld49 = c_str(dr("MesswFld49"))
            it.MesswFld50 = c_str(dr("MesswFld50"))
            it.MesswFld51 = c_str(dr("MesswFld51"))
            it.MesswFld52 = c_str(dr("MesswFld52"))
            it.MesswFld53 = c_str(dr("MesswFld53"))
            it.MesswFld54 = c_str(dr("MesswFld54"))
            it.MesswFld55 = c_str(dr("MesswFld55"))
            it.MesswFld56 = c_str(dr("MesswFld56"))
            it.MesswFld57 = c_str(dr("MesswFld57"))
            it.MesswFld58 = c_str(dr("MesswFld58"))
            it.MesswFld59 = c_str(dr("MesswFld59"))
            ' The last of the 122 columns. Numbering past 60 needs matching columns in both SELECT
            ' statements.
            it.MesswFld60 = c_str(dr("MesswFld60"))
            ' An item is added only after all its columns are read, so a row that throws part way
            ' is never half added.
            Items.Add(it)
        Next
        ' True even for an empty table. A failure shows only as an exception, which Fill_MySQL_U
        ' or Fill_Access_U turns into False.
        Return True
    End Function
End Class
