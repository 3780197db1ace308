' Maps one row of the eTermin_Sync table, keyed by KalID, onto properties, and reads, inserts,
' updates and deletes it on either MySQL or OleDb. Each public operation checks dbAdressen.IsMySQL
' at call time and hands off to a backend twin. That twin gets a connection, runs one command and
' closes it. Reads go from ReadByFilter to the MySQL or OleDb variant and then to the matching
' ReadData overload, which copies the first row into the properties and sets NoMatch. Writes take
' their values from the current properties, so callers fill them before calling Insert or Update.
' Errors are shown through modSonst.msgError instead of being thrown, and the Boolean results
' carry success.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

''' <summary>
''' Declared MustInherit, so instances come from derived classes. DBGrp and TableName are settable
''' properties, and every SQL string here is built from TableName at call time.
''' </summary>
Public MustInherit Class Tab_eTermin_Sync_Base
  Property DBGrp As String = "ADRESSEN"
  Property TableName As String = "eTermin_Sync"
  ''' <summary>
  ''' Shared result flag of the reads. Each read variant sets it True before querying, and only
  ''' ReadData resets it to False on a found row, so a missing connection or a failed query leaves
  ''' it True. A fresh instance built by New() without a read starts with False.
  ''' </summary>
  Property NoMatch As Boolean = False

  ''' <summary>
  ''' Key column. Read and New(_KalID) filter on it, Update puts it into its WHERE clause and never
  ''' changes it, and Insert writes it as a regular value.
  ''' </summary>
  Property KalID As Integer = 0  ' PK

  Property eTerminID As String = ""  ' Terminpl
  Property eTerminCalID As Integer = 0  ' CalID
  ''' <summary>
  ''' Has no initializer, so it holds Date's default until a read or a caller sets it. Insert and
  ''' Update bind it through CmdPars_AddDate rather than Parameters.Add.
  ''' </summary>
  Property eTerminSyncTime As Date  ' Timestamp_LastSync
  Property eTerminSyncMaster As String = ""  ' Master: "P"olaris / "E"xtern
  Property eTerminExternalID As String = ""  ' ExternalID

  Sub New()
    ' Property initializers run before the constructor body, so DBGrp already holds "ADRESSEN"
    ' here.
    modDB.DB_Check_Init(DBGrp)
  End Sub

  Sub New(_KalID As Integer)
    Const cProcName As String = "Sub Tab_eTermin_Sync.new "
    Try
      modDB.DB_Check_Init(DBGrp)
      KalID = _KalID
      Dim sFilter = "KalID = " & KalID
      ' A constructor can't return a result, so callers check NoMatch afterwards. For example,
      ' New(42) reads with the filter "KalID = 42". An exception sets NoMatch True and shows the
      ' error.
      ReadByFilter(sFilter)
    Catch ex As Exception
      NoMatch = True
      modSonst.msgError(ex, "")
    End Try
  End Sub

  Function Read(_KalID As Integer) As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Read "
    Try
      ' KalID is assigned before querying, so it keeps the requested key even when no row is
      ' found.
      KalID = _KalID
      Dim sFilter = "KalID = " & KalID
      ReadByFilter(sFilter)
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    ' ReadByFilter catches its own errors, so this result comes only from NoMatch.
    Return Not NoMatch
  End Function

  ''' <summary>
  ''' sFilter is WHERE-clause text passed unchanged to SQL_getSelectStr. Only the first row of the
  ''' result is loaded, so when several rows match, sOrderBy decides which one lands in the
  ''' properties.
  ''' </summary>
  Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Dim cProcName As String = "Function Tab_eTermin_Sync.ReadByFilter " & sFilter
    Try
      If dbAdressen.IsMySQL Then
        ReadByFilterMySQL(sFilter, sOrderBy)
      Else
        ReadByFilterAccess(sFilter, sOrderBy)
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return Not NoMatch
  End Function

  Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Dim cProcName As String = "Function Tab_eTermin_Sync.ReadByFilterAccess " & sFilter
    Try
      ' Set first so that every early exit, including a missing connection or an exception before
      ' ReadData, reports a miss.
      NoMatch = True
      ' sets NoMatch = true if no rec found 
      Dim oConn As OleDbConnection = dbAdressen.getConnOleDB
      ' The empty Then branch skips the query when no connection is available, which leaves the
      ' result False.
      If IsNothing(oConn) Then
      Else
        ' The Using block disposes the connection at its end, so it is released even when the
        ' Close below is skipped by an exception.
        Using (oConn)
          Dim sSql = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
          Using cmd As New System.Data.OleDb.OleDbCommand(sSql, oConn)
            Try
              Dim dr As OleDbDataReader
              oConn.Open()
              dr = cmd.ExecuteReader()
              ' The static type of dr picks the OleDb overload of ReadData, which sets NoMatch.
              ReadData(dr)
              oConn.Close()
            Catch ex As Exception
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return Not NoMatch
  End Function

  Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Read "
    Try
      ' Same order as the OleDb variant: mark a miss first, then let ReadData clear it on a found
      ' row.
      NoMatch = True
      Dim oConn As MySqlConnection = dbAdressen.getConnMySQL
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          Dim sSql = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
          Using cmd As New MySqlCommand(sSql, oConn)
            Try
              Dim dr As MySqlDataReader
              oConn.Open()
              dr = cmd.ExecuteReader()
              ReadData(dr)
              oConn.Close()
            Catch ex As Exception
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return Not NoMatch
  End Function


  Function ReadData(dr As System.Data.OleDb.OleDbDataReader) As Boolean
    Const cProcName As String = "Function Tab_ArtikelTree.ReadData "
    Try
      ' Read is called once, so any rows after the first are ignored. On a miss only NoMatch
      ' changes, and the other properties keep their earlier values.
      If dr.Read() Then
        KalID = modDB.Col_int(dr, "KalID")

        eTerminID = modDB.Col_Str(dr, "eTerminID", 0)
        eTerminCalID = modDB.Col_int(dr, "eTerminCalID")
        eTerminSyncTime = modDB.Col_date(dr, "eTerminSyncTime")
        eTerminSyncMaster = modDB.Col_Str(dr, "eTerminSyncMaster", 0)
        eTerminExternalID = modDB.Col_Str(dr, "eTerminExternalID", 0)
        NoMatch = False
      Else
        NoMatch = True
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return Not NoMatch
  End Function

  Function ReadData(dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
    Const cProcName As String = "Function Tab_ArtikelTree.ReadData "
    Try
      ' Same first-row-only loading as the OleDb overload, and it reads the same column names.
      If dr.Read() Then
        KalID = modDB.Col_int(dr, "KalID")

        eTerminID = modDB.Col_Str(dr, "eTerminID", 0)
        eTerminCalID = modDB.Col_int(dr, "eTerminCalID")
        eTerminSyncTime = modDB.Col_date(dr, "eTerminSyncTime")
        eTerminSyncMaster = modDB.Col_Str(dr, "eTerminSyncMaster", 0)
        eTerminExternalID = modDB.Col_Str(dr, "eTerminExternalID", 0)
        NoMatch = False
      Else
        NoMatch = True
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return Not NoMatch
  End Function


  ''' <summary>
  ''' Writes all six properties, including KalID, as a new row. It returns True only when the
  ''' backend variant ran its command without an exception.
  ''' </summary>
  Function Insert() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Insert "
    Dim ret As Boolean = False
    Try
      If dbAdressen.IsMySQL Then
        ret = InsertMySQL()
      Else
        ret = InsertAccess()
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function

  Private Function InsertAccess() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.InsertAccess "
    Dim ret = False
    Try
      Dim oConn As OleDbConnection = dbAdressen.getConnOleDB

      ' Without a connection nothing is sent, and ret stays False.
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' OleDb binds ? placeholders by position and ignores parameter names, so the Add calls
          ' below must follow this column list. eTerminSyncTime is the fourth column, which is why
          ' CmdPars_AddDate is the fourth call.
          Dim sSql = "INSERT INTO " & TableName & " ([KalID], [eTerminID], [eTerminCalID], [eTerminSyncTime], [eTerminSyncMaster], [eTerminExternalID]) VALUES (?, ?, ?, ?, ?, ?)"
          Using cmd As New OleDbCommand(sSql, oConn)

            cmd.Parameters.Add("@KalID", OleDbType.Integer).Value = KalID
            cmd.Parameters.Add("@eTerminID", OleDbType.VarChar).Value = c_left(eTerminID, 50)
            cmd.Parameters.Add("@eTerminCalID", OleDbType.Integer).Value = eTerminCalID
            CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
            cmd.Parameters.Add("@eTerminSyncMaster", OleDbType.VarChar).Value = c_left(eTerminSyncMaster, 10)
            cmd.Parameters.Add("@eTerminExternalID", OleDbType.VarChar).Value = c_left(eTerminExternalID, 50)
            Try
              oConn.Open()
              ' The scalar result is discarded. Success is judged only by the absence of an
              ' exception, after which ret is set.
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              ' The exception may come from Open or from the command, so Close is called only when
              ' the connection did not stay closed.
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function

  Private Function InsertMySQL() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.InsertMySQL "
    Dim ret = False
    Try
      Dim oConn As MySqlConnection = dbAdressen.getConnMySQL

      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' MySQL placeholders are named, so the AddWithValue calls bind by name and their order
          ' doesn't matter, as long as the names match these @ tokens.
          Dim sSql = "INSERT INTO " & TableName & " (`KalID`, `eTerminID`, `eTerminCalID`, `eTerminSyncTime`, `eTerminSyncMaster`, `eTerminExternalID`) VALUES (@KalID, @eTerminID, @eTerminCalID, @eTerminSyncTime, @eTerminSyncMaster, @eTerminExternalID)"
          Using cmd As New MySqlCommand(sSql, oConn)

            cmd.Parameters.AddWithValue("@KalID", KalID)
            cmd.Parameters.AddWithValue("@eTerminID", c_left(eTerminID, 50))
            cmd.Parameters.AddWithValue("@eTerminCalID", eTerminCalID)
            CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
            cmd.Parameters.AddWithValue("@eTerminSyncMaster", c_left(eTerminSyncMaster, 10))
            cmd.Parameters.AddWithValue("@eTerminExternalID", c_left(eTerminExternalID, 50))
            Try
              oConn.Open()
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function


  ''' <summary>
  ''' Updates the five non-key columns of the row whose KalID equals the current property. It also
  ''' returns True when no row matched, because only an exception counts as failure.
  ''' </summary>
  Function Update() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Update "
    Dim ret As Boolean = False
    Try
      If dbAdressen.IsMySQL Then
        ret = UpdateMySQL()
      Else
        ret = UpdateAccess()
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function


  Function UpdateAccess() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Update "
    Dim ret = False
    Try
      Dim oConn As OleDbConnection = dbAdressen.getConnOleDB
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' KalID is an Integer, so it is concatenated as plain digits, for example KalID 42 gives
          ' " WHERE KalID = 42". The five ? are bound in the order of this SET list, so the Add
          ' calls below follow it.
          Dim sSql = "UPDATE " & TableName & " SET " _
            & " [eTerminID] = ?, [eTerminCalID] = ?, [eTerminSyncTime] = ?, [eTerminSyncMaster] = ?, [eTerminExternalID] = ? " _
            & " WHERE KalID = " & KalID
          Using cmd As New OleDbCommand(sSql, oConn)
            cmd.Parameters.Add("@eTerminID", OleDbType.VarChar).Value = c_left(eTerminID, 50)
            cmd.Parameters.Add("@eTerminCalID", OleDbType.Integer).Value = eTerminCalID
            CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
            cmd.Parameters.Add("@eTerminSyncMaster", OleDbType.VarChar).Value = c_left(eTerminSyncMaster, 10)
            cmd.Parameters.Add("@eTerminExternalID", OleDbType.VarChar).Value = c_left(eTerminExternalID, 50)
            Try
              oConn.Open()
              ' The number of affected rows is not read, so a missing row is not detected here.
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function


  Private Function UpdateMySQL() As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.Update "
    Dim ret = False
    Try
      Dim oConn As MySqlConnection = dbAdressen.getConnMySQL
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' Named placeholders again, and the WHERE clause is built from KalID the same way as in
          ' UpdateAccess.
          Dim sSql = "UPDATE " & TableName & " SET " _
            & " `eTerminID`=@eTerminID, `eTerminCalID`=@eTerminCalID, `eTerminSyncTime`=@eTerminSyncTime, `eTerminSyncMaster`=@eTerminSyncMaster, `eTerminExternalID`=@eTerminExternalID " _
            & " WHERE KalID = " & KalID
          Using cmd As New MySqlCommand(sSql, oConn)
            cmd.Parameters.AddWithValue("@eTerminID", c_left(eTerminID, 50))
            cmd.Parameters.AddWithValue("@eTerminCalID", eTerminCalID)
            CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
            cmd.Parameters.AddWithValue("@eTerminSyncMaster", c_left(eTerminSyncMaster, 10))
            cmd.Parameters.AddWithValue("@eTerminExternalID", c_left(eTerminExternalID, 50))
            Try
              oConn.Open()
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Removes every row matching sFilter, not just the row held in the properties, which stay
  ''' unchanged. It returns True when the delete command ran without an exception.
  ''' </summary>
  Function DeleteByFilter(sFilter As String) As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.DeleteByFilter "
    Dim ret As Boolean = False
    Try
      If dbAdressen.IsMySQL Then
        ret = DeleteByFilterMySQL(sFilter)
      Else
        ret = DeleteByFilterAccess(sFilter)
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function


  Private Function DeleteByFilterAccess(sFilter As String) As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.DeleteByFilterMySQL "
    Dim ret As Boolean = False
    Try
      Dim oConn As OleDbConnection = dbAdressen.getConnOleDB
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' SQL_GetDelStr builds the statement from TableName and the caller's filter.
          Dim sSql = modDB.SQL_GetDelStr(TableName, sFilter)
          Using cmd As New OleDbCommand(sSql, oConn)
            Try
              oConn.Open()
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function

  Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
    Const cProcName As String = "Function Tab_eTermin_Sync.DeleteByFilterAccess "
    Dim ret As Boolean = False
    Try
      Dim oConn As MySqlConnection = dbAdressen.getConnMySQL
      If IsNothing(oConn) Then
      Else
        Using (oConn)
          ' Same statement builder as the OleDb variant, so one filter string works for both
          ' backends.
          Dim sSql = modDB.SQL_GetDelStr(TableName, sFilter)
          Using cmd As New MySqlCommand(sSql, oConn)
            Try
              oConn.Open()
              cmd.ExecuteScalar()
              oConn.Close()
              ret = True
            Catch ex As Exception
              If oConn.State <> ConnectionState.Closed Then
                oConn.Close()
              End If
              modSonst.msgError(ex, "")
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      modSonst.msgError(ex, "")
    End Try
    Return ret
  End Function

End Class
