' Maps one row of the KdnObj table in the address database onto properties and reads, inserts,
' updates or deletes that row. Each public operation checks modGlobals.dbAdressen.IsMySQL and
' hands off to an OleDb (Access) variant or a MySQL variant. Each variant opens its own
' connection, runs one command and closes the connection. Reads go through ReadData, which copies
' only the first result row and sets NoMatch. Insert stores the generated key in ObjID, and Update
' targets ObjID, so an instance should be read or inserted before it is updated. Errors are shown
' with modSonst.msgError and turned into a False result. Option Compare Text makes string
' comparisons in this file ignore case.
Option Compare Text

'[ObjID]    
'[KundenNr]    
'[Objekt]    
'[ObjAnrede]    
'[ObjBriefanrede]    
'[ObjMatchcode]    
'[ObjAnsprechpartner]    
'[ObjName1]    
'[ObjName2]    
'[ObjName3]    
'[ObjStraße]    
'[ObjS-PLZ]    
'[ObjS-Ort]    
'[ObjTel1]    
'[ObjTel2]    
'[ObjTel3]    
'[ObjTel4]    
'[ObjBemerkungen]    
'[ObjHinweis]

Public MustInherit Class Tab_KdnObj_Base
    ''' <summary>
    ''' Database group handed to modDB.DB_Check_Init by both constructors, so the connection setup
    ''' for ADRESSEN is done before any query runs.
    ''' </summary>
    Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Used as the table name in every SELECT, INSERT, UPDATE and DELETE string this class builds.
    ''' Because it is a settable property, changing it sends all of this instance's statements to
    ''' another table.
    ''' </summary>
    Property TableName As String = "KdnObj"
    ''' <summary>
    ''' Each read variant sets this to True before it connects, and only ReadData sets it back to
    ''' False when it finds a row. Read and ReadByFilter return its negation, so True here means the
    ''' last read found nothing or failed.
    ''' </summary>
    Property NoMatch As Boolean = False

    ''' <summary>
    ''' Stays 0 until a read fills it or an insert stores the generated key. Update, Read and the
    ''' loading constructor all place it into a WHERE clause.
    ''' </summary>
    Public Property ObjID As Integer = 0
    Public Property KundenNr As Integer = 0
    ''' <summary>
    ''' Read and written by both Update variants but absent from both Insert column lists, so a new
    ''' row gets no GUID from this class.
    ''' </summary>
    Public Property GUID As String = ""
    Public Property Objekt As String = ""
    Public Property ObjAnrede As String = ""
    Public Property ObjBriefanrede As String = ""
    Public Property ObjMatchcode As String = ""
    Public Property ObjAnsprechpartner As String = ""
    Public Property ObjName1 As String = ""
    Public Property ObjName2 As String = ""
    Public Property ObjName3 As String = ""
    Public Property ObjStrasse As String = ""
    Public Property ObjSPLZ As String = ""
    Public Property ObjSOrt As String = ""
    Public Property ObjTel1 As String = ""
    Public Property ObjTel2 As String = ""
    Public Property ObjTel3 As String = ""
    Public Property ObjTel4 As String = ""
    Public Property ObjBemerkungen As String = ""
    Public Property ObjHinweis As String = ""


    ''' <summary>
    ''' Only prepares the database group and leaves every property at its default, which is the
    ''' starting point for filling fields and calling Insert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        modDB.DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the row with the given key at construction time. If the row is missing, ReadData
    ''' leaves NoMatch True. An exception also sets NoMatch to True before it is reported, so
    ''' callers check NoMatch after New.
    ''' </summary>
    Public Sub New(_ObjID As Integer)
        MyBase.New()
        Const e As String = "Sub Tab_KdnObj.new "
        Try
            modDB.DB_Check_Init(DBGrp)
            ObjID = _ObjID
            ' The key is an Integer, so it needs no quoting: 42 gives "ObjID = 42".
            Dim sFilter As String = "ObjID = " & ObjID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            NoMatch = True
            modSonst.msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Assigns ObjID before reading, so after a miss ObjID still holds the requested key while the
    ''' other properties keep their earlier values. Returns True only when a row was found.
    ''' </summary>
    Public Function Read(_ObjID As Integer) As Boolean
        Const e As String = "Function Tab_KdnObj.Read "

        Try
            ObjID = _ObjID
            Dim sFilter As String = "ObjID = " & ObjID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function
    ''' <summary>
    ''' sFilter is raw WHERE text passed on unchanged, so callers must quote and escape any string
    ''' values themselves. Only the first returned row is loaded, so when several rows match,
    ''' sOrderBy decides which one fills the instance.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String,
                                   Optional sOrderBy As String = "") As Boolean
        Dim e As String = "Function Tab_KdnObj.ReadByFilter " & sFilter
        Try
            If modGlobals.dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function
    Private Function ReadByFilterAccess(sFilter As String,
                                   Optional sOrderBy As String = "") As Boolean
        Dim e As String = "Function Tab_KdnObj.ReadByFilterAccess " & sFilter

        Try
            ' Setting NoMatch first means an early exit, a connection failure or an exception
            ' leaves the instance marked as not found.
            NoMatch = True
            Dim dbsadr As OleDb.OleDbConnection = modGlobals.dbAdressen.getConnOleDB()
            ' No connection means the function returns False here without touching any property.
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim s As String = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(s, dbsadr)
                    Try
                        dbsadr.Open()
                        Dim dr As OleDb.OleDbDataReader = sqlCommand.ExecuteReader()
                        ' ReadData advances the reader once and copies one row. Any further
                        ' matching rows are ignored.
                        ReadData(dr)
                        dbsadr.Close()
                    Catch ex As Exception
                        ' This catch does not close the connection itself; the enclosing Using
                        ' disposes dbsadr. If ReadData fails partway, some properties may already
                        ' hold values from the new row while NoMatch stays True.
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function
    ''' <summary>
    ''' MySQL counterpart of ReadByFilterAccess, with the same flow: mark not found, open, select,
    ''' hand the reader to ReadData, close.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String,
                                   Optional sOrderBy As String = "") As Boolean
        Const e As String = "Function Tab_KdnObj.Read "

        Try
            NoMatch = True
            Dim dbsadr As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbAdressen.getConnMySQL()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim s As String = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using sqlCommand As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(s, dbsadr)
                    Try
                        dbsadr.Open()
                        Dim dr As MySql.Data.MySqlClient.MySqlDataReader = sqlCommand.ExecuteReader()
                        ReadData(dr)
                        dbsadr.Close()
                    Catch ex As Exception
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function
    ''' <summary>
    ''' Calls dr.Read once. When a row exists, it copies each column into its property through
    ''' modDB.Col_int or modDB.Col_Str and clears NoMatch. Otherwise it sets NoMatch and leaves the
    ''' properties unchanged. Because it is public, a caller holding its own reader can fill an
    ''' instance this way, and each further call on the same reader loads the next row.
    ''' </summary>
    Public Function ReadData(dr As OleDb.OleDbDataReader) As Boolean
        Const e As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read() Then
                ObjID = modDB.Col_int(dr, "ObjID")
                KundenNr = modDB.Col_int(dr, "KundenNr")
                GUID = modDB.Col_Str(dr, "GUID", 0)
                Objekt = modDB.Col_Str(dr, "Objekt", 0)
                ObjAnrede = modDB.Col_Str(dr, "ObjAnrede", 0)
                ObjBriefanrede = modDB.Col_Str(dr, "ObjBriefanrede", 0)
                ObjMatchcode = modDB.Col_Str(dr, "ObjMatchcode", 0)
                ObjAnsprechpartner = modDB.Col_Str(dr, "ObjAnsprechpartner", 0)
                ObjName1 = modDB.Col_Str(dr, "ObjName1", 0)
                ObjName2 = modDB.Col_Str(dr, "ObjName2", 0)
                ObjName3 = modDB.Col_Str(dr, "ObjName3", 0)
                ' Column names with ß and hyphens map to the ASCII property names ObjStrasse,
                ' ObjSPLZ and ObjSOrt. The Insert and Update statements use the same pairing and
                ' must stay in step with it.
                ObjStrasse = modDB.Col_Str(dr, "ObjStraße", 0)
                ObjSPLZ = modDB.Col_Str(dr, "ObjS-PLZ", 0)
                ObjSOrt = modDB.Col_Str(dr, "ObjS-Ort", 0)
                ObjTel1 = modDB.Col_Str(dr, "ObjTel1", 0)
                ObjTel2 = modDB.Col_Str(dr, "ObjTel2", 0)
                ObjTel3 = modDB.Col_Str(dr, "ObjTel3", 0)
                ObjTel4 = modDB.Col_Str(dr, "ObjTel4", 0)
                ObjBemerkungen = modDB.Col_Str(dr, "ObjBemerkungen", 0)
                ObjHinweis = modDB.Col_Str(dr, "ObjHinweis", 0)

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function
    ''' <summary>
    ''' MySQL overload with the same column-to-property mapping as the OleDb one. A column change
    ''' has to be made in both overloads.
    ''' </summary>
    Public Function ReadData(dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Const e As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read() Then
                ObjID = modDB.Col_int(dr, "ObjID")
                KundenNr = modDB.Col_int(dr, "KundenNr")
                GUID = modDB.Col_Str(dr, "GUID", 0)
                Objekt = modDB.Col_Str(dr, "Objekt", 0)
                ObjAnrede = modDB.Col_Str(dr, "ObjAnrede", 0)
                ObjBriefanrede = modDB.Col_Str(dr, "ObjBriefanrede", 0)
                ObjMatchcode = modDB.Col_Str(dr, "ObjMatchcode", 0)
                ObjAnsprechpartner = modDB.Col_Str(dr, "ObjAnsprechpartner", 0)
                ObjName1 = modDB.Col_Str(dr, "ObjName1", 0)
                ObjName2 = modDB.Col_Str(dr, "ObjName2", 0)
                ObjName3 = modDB.Col_Str(dr, "ObjName3", 0)
                ObjStrasse = modDB.Col_Str(dr, "ObjStraße", 0)
                ObjSPLZ = modDB.Col_Str(dr, "ObjS-PLZ", 0)
                ObjSOrt = modDB.Col_Str(dr, "ObjS-Ort", 0)
                ObjTel1 = modDB.Col_Str(dr, "ObjTel1", 0)
                ObjTel2 = modDB.Col_Str(dr, "ObjTel2", 0)
                ObjTel3 = modDB.Col_Str(dr, "ObjTel3", 0)
                ObjTel4 = modDB.Col_Str(dr, "ObjTel4", 0)
                ObjBemerkungen = modDB.Col_Str(dr, "ObjBemerkungen", 0)
                ObjHinweis = modDB.Col_Str(dr, "ObjHinweis", 0)

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Picks the driver and returns True only when the chosen variant finished all its steps,
    ''' including reading the new key.
    ''' </summary>
    Public Function Insert() As Boolean
        Const e As String = "Function Tab_KdnObj.Insert "
        Dim b As Boolean = False

        Try
            If modGlobals.dbAdressen.IsMySQL Then
                b = InsertMySQL()
            Else
                b = InsertAccess()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' ObjID is not in the column list, so the database assigns the key, and GUID is not written.
    ''' KundenNr and the seventeen text fields are sent as positional parameters.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Const e As String = "Function Tab_KdnObj.InsertAccess "
        Dim b As Boolean = False

        Try
            Dim dbsadr As OleDb.OleDbConnection = modGlobals.dbAdressen.getConnOleDB()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                ' ID: Erster Parameter wird mit 0 (Null) belegt, Id Vergabe übernimmt dann Datenbank
                ' OleDB hat keine benannte Parameter!
                Dim sInsertStr As String = "INSERT INTO " & TableName &
                    " ([KundenNr], [Objekt], [ObjAnrede], [ObjBriefanrede], [ObjMatchcode], [ObjAnsprechpartner], [ObjName1], " &
                    "[ObjName2], [ObjName3], [ObjStraße], [ObjS-PLZ], [ObjS-Ort], [ObjTel1], [ObjTel2], [ObjTel3], [ObjTel4], [ObjBemerkungen], [ObjHinweis]) " &
                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                ' Each Parameters.Add must follow the column order of sInsertStr. For example, the
                ' third Add fills [ObjAnrede], and swapping two lines would write values into the
                ' wrong columns without any error.
                Using sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(sInsertStr, dbsadr)
                    sqlCommand.Parameters.Add("@KundenNr", OleDb.OleDbType.Integer).Value = KundenNr
                    ' Text values pass through modAf.c_left with a limit per field, for example 10
                    ' for ObjSPLZ and 80 for ObjBriefanrede. Both Insert and both Update variants
                    ' use the same numbers, so keep them equal when a column changes.
                    sqlCommand.Parameters.Add("@Objekt", OleDb.OleDbType.VarChar).Value = modAf.c_left(Objekt, 50)
                    sqlCommand.Parameters.Add("@ObjAnrede", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjAnrede, 40)
                    sqlCommand.Parameters.Add("@ObjBriefanrede", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjBriefanrede, 80)
                    sqlCommand.Parameters.Add("@ObjMatchcode", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjMatchcode, 30)
                    sqlCommand.Parameters.Add("@ObjAnsprechpartner", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjAnsprechpartner, 40)
                    sqlCommand.Parameters.Add("@ObjName1", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName1, 40)
                    sqlCommand.Parameters.Add("@ObjName2", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName2, 40)
                    sqlCommand.Parameters.Add("@ObjName3", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName3, 40)
                    sqlCommand.Parameters.Add("@ObjStrasse", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjStrasse, 40)
                    sqlCommand.Parameters.Add("@ObjSPLZ", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjSPLZ, 10)
                    sqlCommand.Parameters.Add("@ObjSOrt", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjSOrt, 40)
                    sqlCommand.Parameters.Add("@ObjTel1", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel1, 50)
                    sqlCommand.Parameters.Add("@ObjTel2", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel2, 50)
                    sqlCommand.Parameters.Add("@ObjTel3", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel3, 50)
                    sqlCommand.Parameters.Add("@ObjTel4", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel4, 50)
                    ' The two LongVarChar fields are passed as they are, with no c_left limit.
                    sqlCommand.Parameters.Add("@ObjBemerkungen", OleDb.OleDbType.LongVarChar).Value = ObjBemerkungen
                    sqlCommand.Parameters.Add("@ObjHinweis", OleDb.OleDbType.LongVarChar).Value = ObjHinweis

                    Try
                        dbsadr.Open()
                        ' ExecuteScalar runs the INSERT, and its return value is not used.
                        sqlCommand.ExecuteScalar()
                        ' The key is fetched on the same connection while it is still open, before
                        ' Close. Moving this after Close would separate the lookup from the
                        ' connection the insert ran on.
                        ObjID = modDB.OleDb_GetAutoID(dbsadr)
                        dbsadr.Close()
                        ' Set only after the insert and the key lookup both succeeded, so a failed
                        ' lookup returns False even though a row may already have been written.
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return b
    End Function
    Private Function InsertMySQL() As Boolean
        Const e As String = "Function Tab_KdnObj.InsertMySQL "
        Dim b As Boolean = False

        Try
            Dim dbsadr As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbAdressen.getConnMySQL()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim sInsertStr As String = "INSERT INTO " & TableName &
                    " (`KundenNr`, `Objekt`, `ObjAnrede`, `ObjBriefanrede`, `ObjMatchcode`, `ObjAnsprechpartner`, `ObjName1`, " &
                    "`ObjName2`, `ObjName3`, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, `ObjTel1`, `ObjTel2`, `ObjTel3`, `ObjTel4`, " &
                    "`ObjBemerkungen`, `ObjHinweis`) " &
                    "VALUES (@KundenNr, @Objekt, @ObjAnrede, @ObjBriefanrede, @ObjMatchcode, @ObjAnsprechpartner, @ObjName1, " &
                    "@ObjName2, @ObjName3, @ObjStrasse, @ObjSPLZ, @ObjSOrt, @ObjTel1, @ObjTel2, @ObjTel3, @ObjTel4, " &
                    "@ObjBemerkungen, @ObjHinweis)"
                ' Appending the SELECT makes one batch. ExecuteScalar then returns the
                ' LAST_INSERT_ID value from that result set, which becomes ObjID below.
                sInsertStr &= ";SELECT LAST_INSERT_ID();"
                Using sqlCommand As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(sInsertStr, dbsadr)
                    ' AddWithValue takes the parameter type from the .NET value: Integer for
                    ' KundenNr and String for the text fields.
                    sqlCommand.Parameters.AddWithValue("@KundenNr", KundenNr)
                    sqlCommand.Parameters.AddWithValue("@Objekt", modAf.c_left(Objekt, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjAnrede", modAf.c_left(ObjAnrede, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjBriefanrede", modAf.c_left(ObjBriefanrede, 80))
                    sqlCommand.Parameters.AddWithValue("@ObjMatchcode", modAf.c_left(ObjMatchcode, 30))
                    sqlCommand.Parameters.AddWithValue("@ObjAnsprechpartner", modAf.c_left(ObjAnsprechpartner, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName1", modAf.c_left(ObjName1, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName2", modAf.c_left(ObjName2, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName3", modAf.c_left(ObjName3, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjStrasse", modAf.c_left(ObjStrasse, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjSPLZ", modAf.c_left(ObjSPLZ, 10))
                    sqlCommand.Parameters.AddWithValue("@ObjSOrt", modAf.c_left(ObjSOrt, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjTel1", modAf.c_left(ObjTel1, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel2", modAf.c_left(ObjTel2, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel3", modAf.c_left(ObjTel3, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel4", modAf.c_left(ObjTel4, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjBemerkungen", ObjBemerkungen)
                    sqlCommand.Parameters.AddWithValue("@ObjHinweis", ObjHinweis)

                    Try
                        dbsadr.Open()
                        ' If the scalar conversion or the batch throws, b stays False and ObjID
                        ' keeps its earlier value.
                        ObjID = modAf.c_int(sqlCommand.ExecuteScalar())
                        dbsadr.Close()
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Writes the current property values to the row named by ObjID. With ObjID still 0, the WHERE
    ''' clause becomes "ObjID = 0".
    ''' </summary>
    Public Function Update() As Boolean
        Const e As String = "Function Tab_KdnObj.Update "
        Dim b As Boolean = False

        Try
            If modGlobals.dbAdressen.IsMySQL Then
                b = UpdateMySQL()
            Else
                b = UpdateAccess()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Overwrites every column, GUID included, from the properties. The WHERE clause is built by
    ''' concatenating the Integer key, so 42 gives "WHERE ObjID = 42".
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Const e As String = "Function Tab_KdnObj.Update "
        Dim b As Boolean = False

        Try
            Dim dbsadr As OleDb.OleDbConnection = modGlobals.dbAdressen.getConnOleDB()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim sUpdateStr As String = "UPDATE " & TableName & " SET " &
                    " [KundenNr] = ?, [GUID] = ?, [Objekt] = ?, [ObjAnrede] = ?, [ObjBriefanrede] = ?, " &
                    "[ObjMatchcode] = ?, [ObjAnsprechpartner] = ?, [ObjName1] = ?, [ObjName2] = ?, [ObjName3] = ?, [ObjStraße] = ?, " &
                    "[ObjS-PLZ] = ?, [ObjS-Ort] = ?, [ObjTel1] = ?, [ObjTel2] = ?, [ObjTel3] = ?, [ObjTel4] = ?, " &
                    "[ObjBemerkungen] = ?, [ObjHinweis] = ? " &
            " WHERE ObjID = " & ObjID
                Using sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(sUpdateStr, dbsadr)
                    ' GUID is the second positional value here, unlike in the Insert list. The Add
                    ' order must match sUpdateStr exactly.
                    sqlCommand.Parameters.Add("@KundenNr", OleDb.OleDbType.Integer).Value = KundenNr
                    sqlCommand.Parameters.Add("@GUID", OleDb.OleDbType.VarChar).Value = modAf.c_left(GUID, 0)
                    sqlCommand.Parameters.Add("@Objekt", OleDb.OleDbType.VarChar).Value = modAf.c_left(Objekt, 50)
                    sqlCommand.Parameters.Add("@ObjAnrede", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjAnrede, 40)
                    sqlCommand.Parameters.Add("@ObjBriefanrede", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjBriefanrede, 80)
                    sqlCommand.Parameters.Add("@ObjMatchcode", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjMatchcode, 30)
                    sqlCommand.Parameters.Add("@ObjAnsprechpartner", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjAnsprechpartner, 40)
                    sqlCommand.Parameters.Add("@ObjName1", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName1, 40)
                    sqlCommand.Parameters.Add("@ObjName2", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName2, 40)
                    sqlCommand.Parameters.Add("@ObjName3", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjName3, 40)
                    sqlCommand.Parameters.Add("@ObjStrasse", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjStrasse, 40)
                    sqlCommand.Parameters.Add("@ObjSPLZ", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjSPLZ, 10)
                    sqlCommand.Parameters.Add("@ObjSOrt", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjSOrt, 40)
                    sqlCommand.Parameters.Add("@ObjTel1", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel1, 50)
                    sqlCommand.Parameters.Add("@ObjTel2", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel2, 50)
                    sqlCommand.Parameters.Add("@ObjTel3", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel3, 50)
                    sqlCommand.Parameters.Add("@ObjTel4", OleDb.OleDbType.VarChar).Value = modAf.c_left(ObjTel4, 50)
                    sqlCommand.Parameters.Add("@ObjBemerkungen", OleDb.OleDbType.LongVarChar).Value = ObjBemerkungen
                    sqlCommand.Parameters.Add("@ObjHinweis", OleDb.OleDbType.LongVarChar).Value = ObjHinweis

                    Try
                        dbsadr.Open()
                        ' The result is not checked, so b becomes True whenever the statement
                        ' runs, even if no row had that ObjID.
                        sqlCommand.ExecuteScalar()
                        dbsadr.Close()
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return b
    End Function
    ''' <summary>
    ''' MySQL counterpart of UpdateAccess, with named placeholders and the same key concatenation
    ''' and field limits.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Const e As String = "Function Tab_KdnObj.Update "
        Dim b As Boolean = False

        Try
            Dim dbsadr As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbAdressen.getConnMySQL()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                Dim sUpdateStr As String = "UPDATE " & TableName & " SET " &
                    " `KundenNr`=@KundenNr, `GUID`=@GUID, `Objekt`=@Objekt, `ObjAnrede`=@ObjAnrede, `ObjBriefanrede`=@ObjBriefanrede, " &
                    "`ObjMatchcode`=@ObjMatchcode, `ObjAnsprechpartner`=@ObjAnsprechpartner, `ObjName1`=@ObjName1, `ObjName2`=@ObjName2, `ObjName3`=@ObjName3, `ObjStraße`=@ObjStrasse, " &
                    "`ObjS-PLZ`=@ObjSPLZ, `ObjS-Ort`=@ObjSOrt, `ObjTel1`=@ObjTel1, `ObjTel2`=@ObjTel2, `ObjTel3`=@ObjTel3, `ObjTel4`=@ObjTel4, " &
                    "`ObjBemerkungen`=@ObjBemerkungen, `ObjHinweis`=@ObjHinweis " &
            " WHERE ObjID = " & ObjID
                Using sqlCommand As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(sUpdateStr, dbsadr)
                    sqlCommand.Parameters.AddWithValue("@KundenNr", KundenNr)
                    sqlCommand.Parameters.AddWithValue("@GUID", modAf.c_left(GUID, 0))
                    sqlCommand.Parameters.AddWithValue("@Objekt", modAf.c_left(Objekt, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjAnrede", modAf.c_left(ObjAnrede, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjBriefanrede", modAf.c_left(ObjBriefanrede, 80))
                    sqlCommand.Parameters.AddWithValue("@ObjMatchcode", modAf.c_left(ObjMatchcode, 30))
                    sqlCommand.Parameters.AddWithValue("@ObjAnsprechpartner", modAf.c_left(ObjAnsprechpartner, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName1", modAf.c_left(ObjName1, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName2", modAf.c_left(ObjName2, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjName3", modAf.c_left(ObjName3, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjStrasse", modAf.c_left(ObjStrasse, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjSPLZ", modAf.c_left(ObjSPLZ, 10))
                    sqlCommand.Parameters.AddWithValue("@ObjSOrt", modAf.c_left(ObjSOrt, 40))
                    sqlCommand.Parameters.AddWithValue("@ObjTel1", modAf.c_left(ObjTel1, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel2", modAf.c_left(ObjTel2, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel3", modAf.c_left(ObjTel3, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjTel4", modAf.c_left(ObjTel4, 50))
                    sqlCommand.Parameters.AddWithValue("@ObjBemerkungen", ObjBemerkungen)
                    sqlCommand.Parameters.AddWithValue("@ObjHinweis", ObjHinweis)

                    Try
                        dbsadr.Open()
                        ' As in the Access variant, success means the statement ran. The number of
                        ' changed rows is not inspected.
                        sqlCommand.ExecuteScalar()
                        dbsadr.Close()
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return b
    End Function
    ''' <summary>
    ''' sFilter is raw WHERE text handed to modDB.SQL_GetDelStr, so the caller controls which rows
    ''' are removed and must escape values itself. True means the command ran, not that anything was
    ''' deleted.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Const e As String = "Function Tab_KdnObj.DeleteByFilter "
        Dim b As Boolean = False

        Try
            If modGlobals.dbAdressen.IsMySQL Then
                b = DeleteByFilterMySQL(sFilter)
            Else
                b = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return b
    End Function
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Const e As String = "Function Tab_KdnObj.DeleteByFilterMySQL "
        Dim b As Boolean = False

        Try
            Dim dbsadr As OleDb.OleDbConnection = modGlobals.dbAdressen.getConnOleDB()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                ' The delete string comes from the same kind of filter used by ReadByFilter, so a
                ' filter that selects rows for reading removes those same rows here.
                Dim sDelStr As String = modDB.SQL_GetDelStr(TableName, sFilter)
                Using sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(sDelStr, dbsadr)
                    Try
                        dbsadr.Open()
                        sqlCommand.ExecuteScalar()
                        dbsadr.Close()
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return b
    End Function
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Const e As String = "Function Tab_KdnObj.DeleteByFilterAccess "
        Dim b As Boolean = False

        Try
            Dim dbsadr As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbAdressen.getConnMySQL()
            If IsNothing(dbsadr) Then Exit Function
            Using (dbsadr)
                ' Same path as the Access variant, but on the MySQL connection. Errors close the
                ' connection, are reported, and return False.
                Dim sDelStr As String = modDB.SQL_GetDelStr(TableName, sFilter)
                Using sqlCommand As MySql.Data.MySqlClient.MySqlCommand = New MySql.Data.MySqlClient.MySqlCommand(sDelStr, dbsadr)
                    Try
                        dbsadr.Open()
                        sqlCommand.ExecuteScalar()
                        dbsadr.Close()
                        b = True
                    Catch ex As Exception
                        If Not dbsadr.State = ConnectionState.Closed Then dbsadr.Close()
                        modSonst.msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try

        Return b
    End Function

End Class
