Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of DokumentDateien, read from MySQL or Access as dbBriefe.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_DokumentDateienList_Base
    ''' <summary>
    ''' DBGrp is used only by the constructor's DB_Check_Init call. Fill and both _U methods always
    ''' read through dbBriefe, so changing DBGrp after construction does not change which database
    ''' is queried.
    ''' </summary>
    Public Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' OK stays False until a Fill succeeds. After the constructor it tells the caller whether the
    ''' initial load worked, since errors there are shown rather than thrown.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_DokumentDateien)

    ''' <summary>
    ''' Any failure is reported through msgError and swallowed. The object is still created, and
    ''' callers must check OK instead of catching an exception.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            ' If this throws, Fill is skipped, so Items stays empty and OK stays False.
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
            ' Resetting OK before any work means an exception anywhere below leaves it False.
            ' Clearing Items makes a repeated Fill replace the list instead of growing it.
            OK = False
            Items.Clear()
            Dim SQL As String
            ' IsMySQL is read again when the fill method is chosen below, so the column quoting
            ' and the backend match only while the flag does not change in between.
            If dbBriefe.IsMySQL Then
                SQL = "SELECT `DateiNr`, `DateiBez`, `DokumentNr`, `Grp`, `Suchwort1`, `Suchwort2`, `Suchwort3`, `Beschreibung`, `DateiName`, `DateiEndung`, `DatumZeit`, `DateiKByte`, `ProjektID`, `Belegart`, `BelegNr`, `Adressart`, `AdressNr`, `ObjID`, `Objekt`, `AnlID`, `AnlType`, `MitarbNr`, `NUGesendet`, `M_AttachmentID`, `M_Deleted`, `M_ReadOnly`, `M_lastModified`, `InvoiceID`, `JobID`, `wsDaigUNR`, `wsDaigProject`, `Formular_GUID`, `wsPromosObjNr`, `KzReadOnly` FROM DokumentDateien "
            Else
                SQL = "SELECT [DateiNr], [DateiBez], [DokumentNr], [Grp], [Suchwort1], [Suchwort2], [Suchwort3], [Beschreibung], [DateiName], [DateiEndung], [DatumZeit], [DateiKByte], [ProjektID], [Belegart], [BelegNr], [Adressart], [AdressNr], [ObjID], [Objekt], [AnlID], [AnlType], [MitarbNr], [NUGesendet], [M_AttachmentID], [M_Deleted], [M_ReadOnly], [M_lastModified], [InvoiceID], [JobID], [wsDaigUNR], [wsDaigProject], [Formular_GUID], [wsPromosObjNr], [KzReadOnly] FROM DokumentDateien "
            End If
            ' A nonzero length converts to True. For example, sFilter "`Grp` = 'A'" gives "...
            ' FROM DokumentDateien  WHERE `Grp` = 'A'", and the doubled space is harmless.
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            ' AddRows itself only returns True, so a False here means there was no connection, the
            ' query failed, or an exception was caught inside the _U method.
            OK = If(dbBriefe.IsMySQL, Fill_MySQL_U(SQL), Fill_Access_U(SQL))
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return OK
    End Function

    ''' <summary>
    ''' Takes a complete SELECT with the columns of Fill. True when the query ran, also with no rows.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()
            ' AndAlso skips the query when no connection is available, leaving Items untouched and
            ' falling through to return False.
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "DokumentDateien", "DokumentDateien") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "DokumentDateien", "DokumentDateien") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Columns are looked up by name, so a SELECT passed to a _U method that lacks any of these
    ''' columns throws on that row. The caller catches it and returns False, but the rows added
    ''' before the failing one stay in Items.
    ''' </summary>
    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_DokumentDateien
            it.DateiNr = c_str(dr("DateiNr"))
            it.DateiBez = c_str(dr("DateiBez"))
            it.DokumentNr = c_str(dr("DokumentNr"))
            it.Grp = c_str(dr("Grp"))
            it.Suchwort1 = c_str(dr("Suchwort1"))
            it.Suchwort2 = c_str(dr("Suchwort2"))
            it.Suchwort3 = c_str(dr("Suchwort3"))
            it.Beschreibung = c_str(dr("Beschreibung"))
            it.DateiName = c_str(dr("DateiName"))
            it.DateiEndung = c_str(dr("DateiEndung"))
            ' DatumZeit, NUGesendet and M_lastModified are read as dates, DateiKByte as a double,
            ' and the M_ and Kz flags as booleans. A column type change in the table must match
            ' these converters.
            it.DatumZeit = c_Date(dr("DatumZeit"))
            it.DateiKByte = c_dbl(dr("DateiKByte"))
            it.ProjektID = c_int(dr("ProjektID"))
            it.Belegart = c_str(dr("Belegart"))
            it.BelegNr = c_int(dr("BelegNr"))
            it.Adressart = c_str(dr("Adressart"))
            it.AdressNr = c_int(dr("AdressNr"))
            it.ObjID = c_int(dr("ObjID"))
            it.Objekt = c_str(dr("Objekt"))
            it.AnlID = c_int(dr("AnlID"))
            it.AnlType = c_str(dr("AnlType"))
            it.MitarbNr = c_int(dr("MitarbNr"))
            it.NUGesendet = c_Date(dr("NUGesendet"))
            it.M_AttachmentID = c_int(dr("M_AttachmentID"))
            it.M_Deleted = c_bool(dr("M_Deleted"))
            it.M_ReadOnly = c_bool(dr("M_ReadOnly"))
            it.M_lastModified = c_Date(dr("M_lastModified"))
            it.InvoiceID = c_int(dr("InvoiceID"))
            it.JobID = c_int(dr("JobID"))
            it.wsDaigUNR = c_str(dr("wsDaigUNR"))
            it.wsDaigProject = c_str(dr("wsDaigProject"))
            it.Formular_GUID = c_str(dr("Formular_GUID"))
            it.wsPromosObjNr = c_str(dr("wsPromosObjNr"))
            it.KzReadOnly = c_bool(dr("KzReadOnly"))
            Items.Add(it)
        Next
        ' An empty result table still returns True, matching the rule that a query without rows
        ' counts as success.
        Return True
    End Function
End Class
