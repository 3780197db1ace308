''' <summary>
''' Maps one row of the ArtikelOMD table onto the properties of this abstract class and moves it to
''' and from either a MySQL or an OleDb (Access) database, choosing the backend on every call
''' through dbSet.IsMySQL. Each public operation (ReadByFilter, Insert, Update, DeleteByFilter) only
''' dispatches to a private backend method. That method gets a connection from dbSet, builds the SQL
''' from TableName, runs it and disposes the connection. Reads copy the first matching row into all
''' properties and record the outcome in NoMatch. Insert and Update write every property back to the
''' row keyed by IdentNr. Errors are passed to msgError and turned into a False result or a set
''' NoMatch instead of being thrown, so callers learn of failure only from return values.
''' </summary>
Public MustInherit Class Tab_ArtikelOMD_Base
    ''' <summary>
    ''' Both constructors pass this to modDB.DB_Check_Init. As a property initializer it already
    ''' holds "SET" when the base constructor body runs. A value assigned in a derived constructor
    ''' arrives only after that call has been made.
    ''' </summary>
    Public Property DBGrp As String = "SET"
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE below. Changing it
    ''' retargets all statements of both backends at once, so the new table must have the same
    ''' column names.
    ''' </summary>
    Public Property TableName As String = "ArtikelOMD"

    ''' <summary>
    ''' Holds the outcome of the last read. Each backend read sets it to True before querying and
    ''' back to False only after a row has been copied. ReadByFilter and Read return its negation. A
    ''' freshly built default instance reports False, although nothing has been read.
    ''' </summary>
    Public Property NoMatch As Boolean = False


    ''' <summary>
    ''' Key of the row. IdentNrFilter builds the read filter from it, and both Update variants bind
    ''' it last for their WHERE clause. It is absent from the SET lists, so Update can never change
    ''' the key of an existing row.
    ''' </summary>
    Public Property IdentNr As String = ""
    Public Property LfKennz As String = ""
    Public Property supplierPid As String = ""
    Public Property gtin As String = ""
    Public Property manufacturerId As String = ""
    Public Property manufacturerIdType As String = ""
    Public Property manufacturerPid As String = ""
    ''' <summary>
    ''' These section fields and des_productDescr and des_marketingText are bound without c_left, as
    ''' LongVarChar under OleDb and as plain strings under MySQL. The short text fields, by
    ''' contrast, get a fixed width per column on insert and update.
    ''' </summary>
    Public Property basic As String = ""
    Public Property additional As String = ""
    Public Property prices As String = ""
    Public Property descriptions As String = ""
    Public Property logistics As String = ""
    Public Property sparepartlists As String = ""
    Public Property pictures As String = ""
    Public Property documents As String = ""
    ''' <summary>
    ''' The GetTime_* properties and bas_startOfValidity have no initializer, so until a read fills
    ''' them they hold Date's default value, Date.MinValue. Both insert and update bind them through
    ''' CmdPars_AddDate, like every other Date here.
    ''' </summary>
    Public Property GetTime_basic As Date
    Public Property GetTime_additional As Date
    Public Property GetTime_prices As Date
    Public Property GetTime_descriptions As Date
    Public Property GetTime_logistics As Date
    Public Property GetTime_sparepartlists As Date
    Public Property GetTime_pictures As Date
    Public Property GetTime_documents As Date
    ''' <summary>
    ''' The bas_, add_, pri_ and des_ properties sit in their own columns next to the raw section
    ''' texts above. The code shown only copies them between the properties and the row and never
    ''' derives one from another.
    ''' </summary>
    Public Property bas_productType As String = ""
    Public Property bas_startOfValidity As Date
    Public Property bas_productShortDescr As String = ""
    Public Property bas_priceOnDemand As Boolean = False
    ''' <summary>
    ''' Numeric columns default to 0.0 and are bound as Double under OleDb. Under MySQL,
    ''' AddWithValue infers the parameter type from the Double value.
    ''' </summary>
    Public Property add_minOrderQuantity As Double = 0.0
    Public Property add_minOrderUnit As String = ""
    ''' <summary>
    ''' Each price is stored as a trio of value, _basis and _ME columns. On write, the _ME text gets
    ''' width 10, and the value and basis go unchanged as Doubles.
    ''' </summary>
    Public Property pri_listPrice As Double = 0.0
    Public Property pri_listPrice_basis As Double = 0.0
    Public Property pri_listPrice_ME As String = ""
    Public Property pri_netPrice As Double = 0.0
    Public Property pri_netPrice_basis As Double = 0.0
    Public Property pri_netPrice_ME As String = ""
    Public Property des_shorttext1 As String = ""
    Public Property des_shorttext2 As String = ""
    Public Property des_productDescr As String = ""
    Public Property des_marketingText As String = ""
    Public Property pri_rrp As Double = 0.0
    Public Property pri_rrp_basis As Double = 0.0
    Public Property pri_rrp_ME As String = ""

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
        ' Only prepares the database group. Every property keeps its initializer value, and
        ' nothing is read until Read or ReadByFilter is called.
        modDB.DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Constructor by IdentNr
    ''' </summary>
    ''' <param name="_IdentNr"></param>
    Public Sub New(_IdentNr As String)
        Dim s As String = "Sub Tab_ArtikelOMD.new "

        Try
            ' The database group is prepared before any query, so the read below runs against an
            ' initialised group. By this point DBGrp has already been set to "SET" by its
            ' initializer.
            modDB.DB_Check_Init(DBGrp)
            ' Assigned before the read, so the instance keeps the requested key even when no row
            ' matches.
            IdentNr = _IdentNr

            ' Goes through IdentNrFilter so that quotes, and under MySQL backslashes, in the key
            ' cannot end the SQL string literal early.
            Dim sFilter As String = IdentNrFilter(IdentNr)
            ' The Boolean result is dropped. The caller checks NoMatch after construction to learn
            ' whether the row exists.
            ReadByFilter(sFilter)

        Catch ex As Exception
            ' Marks the instance as not found when initialisation or filter building throws before
            ' a read could set NoMatch itself.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Read Data from DB by IdentNr
    ''' </summary>
    ''' <param name="_IdentNr">IdentNr</param>
    ''' <returns>true when found</returns>
    Public Function Read(_IdentNr As String) As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.Read "

        Try
            ' Assigned first, so after a miss IdentNr holds the requested key while all other
            ' properties keep their previous values. An Insert that follows then writes a new row
            ' under that key. After a hit, the value read from the row overwrites it.
            IdentNr = _IdentNr

            ' The quoting and escaping of the key is shared with the constructor through
            ' IdentNrFilter.
            Dim sFilter As String = IdentNrFilter(IdentNr)
            ReadByFilter(sFilter)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Result is taken from NoMatch and not from ReadByFilter's return value. If the dispatch
        ' throws before a backend has reset NoMatch, the result from the previous read is
        ' returned.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Builds the filter for an IdentNr as a string literal for the active database
    ''' </summary>
    ''' <param name="sIdentNr">IdentNr</param>
    ''' <returns>SQLFilter</returns>
    Private Function IdentNrFilter(sIdentNr As String) As String
        ' Doubles each single quote so the value stays inside the literal. Example: A'1 becomes
        ' A''1, giving the filter IdentNr = 'A''1'.
        Dim sValue As String = Replace(sIdentNr, "'", "''")
        ' MySQL by default treats a backslash inside a string literal as an escape character, so
        ' it is doubled as well. Example: X\Y'Z becomes IdentNr = 'X\\Y''Z' under MySQL and
        ' IdentNr = 'X\Y''Z' under OleDb.
        If dbSet.IsMySQL Then
            sValue = Replace(sValue, "\", "\\")
        End If
        ' Returns a bare condition without WHERE, because ReadByFilter adds the keyword itself.
        Return "IdentNr = '" & sValue & "'"
    End Function
    ''' <summary>
    ''' Read Data by filter
    ''' </summary>
    ''' <param name="sFilter">SQLFilter</param>
    ''' <param name="sOrderBy">Sort</param>
    ''' <returns>true when found</returns>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.ReadByFilter " & sFilter
        Try
            ' Backend is decided per call, so one instance follows any change of dbSet.IsMySQL
            ' between calls.
            If dbSet.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ' Every database other than MySQL goes through the OleDb branch.
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            ' The backends catch their own errors. This handler covers only the IsMySQL check and
            ' the dispatch, and then NoMatch keeps its earlier value.
            msgError(ex, "")
        End Try

        ' Both backends return Not NoMatch themselves, but that return value is ignored here and
        ' NoMatch is read again instead.
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Read Data by filter for access
    ''' </summary>
    ''' <param name="sFilter">SQLFilter</param>
    ''' <param name="sOrderBy">Sort</param>
    ''' <returns>true when found</returns>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.ReadByFilterAccess " & sFilter

        Try
            ' Reset before anything else, so every early exit or exception below reports "not
            ' found" unless a row was fully copied.
            NoMatch = True
            ' The connection is wrapped in Using below and disposed when this method ends, so
            ' dbSet must hand out a connection that no other code goes on to use.
            Dim oConn As OleDb.OleDbConnection = dbSet.getConnOleDB
            If IsNothing(oConn) Then
                ' Exit Function returns False, the default value of the Boolean result, and
                ' NoMatch stays True.
                Exit Function
            End If
            Using (oConn)
                Dim sSQL As String = "SELECT * FROM " & TableName

                ' Len is used as a condition: any non-empty filter adds a WHERE clause. An empty
                ' filter selects the whole table, and the first row returned is loaded.
                If Len(sFilter) Then
                    ' Turns * into the SQL wildcard %, so a filter such as gtin LIKE '40*' becomes
                    ' gtin LIKE '40%'. The replacement covers the whole filter text, including
                    ' quoted values.
                    sFilter = Replace(sFilter, "*", "%", , , vbTextCompare)
                    sSQL = sSQL & " WHERE " & sFilter
                End If
                ' ORDER BY text is appended verbatim. Because only the first row is kept, sorting
                ' decides which of several matches gets loaded.
                If Len(sOrderBy) Then
                    sSQL = sSQL & " ORDER BY " & sOrderBy
                End If

                Using oCmd As New OleDb.OleDbCommand(sSQL, oConn)
                    Try
                        ' The connection is opened only here, inside the inner Try, so a failure
                        ' while opening is reported by the inner handler and leaves NoMatch True.
                        oConn.Open()
                        Dim dr As OleDb.OleDbDataReader
                        dr = oCmd.ExecuteReader()
                        ' The loop body runs at most once, because Exit While follows the copy of
                        ' the first row.
                        While dr.Read() = True
                            ' Columns are read by name, so their order in the SELECT * result does
                            ' not matter. Each assignment overwrites the current property value.
                            IdentNr = Col_Str(dr, "IdentNr", 0)
                            LfKennz = Col_Str(dr, "LfKennz", 0)
                            supplierPid = Col_Str(dr, "supplierPid", 0)
                            gtin = Col_Str(dr, "gtin", 0)
                            manufacturerId = Col_Str(dr, "manufacturerId", 0)
                            manufacturerIdType = Col_Str(dr, "manufacturerIdType", 0)
                            manufacturerPid = Col_Str(dr, "manufacturerPid", 0)
                            basic = Col_Str(dr, "basic", 0)
                            additional = Col_Str(dr, "additional", 0)
                            prices = Col_Str(dr, "prices", 0)
                            descriptions = Col_Str(dr, "descriptions", 0)
                            logistics = Col_Str(dr, "logistics", 0)
                            sparepartlists = Col_Str(dr, "sparepartlists", 0)
                            pictures = Col_Str(dr, "pictures", 0)
                            documents = Col_Str(dr, "documents", 0)
                            GetTime_basic = Col_date(dr, "GetTime_basic")
                            GetTime_additional = Col_date(dr, "GetTime_additional")
                            GetTime_prices = Col_date(dr, "GetTime_prices")
                            GetTime_descriptions = Col_date(dr, "GetTime_descriptions")
                            GetTime_logistics = Col_date(dr, "GetTime_logistics")
                            GetTime_sparepartlists = Col_date(dr, "GetTime_sparepartlists")
                            GetTime_pictures = Col_date(dr, "GetTime_pictures")
                            GetTime_documents = Col_date(dr, "GetTime_documents")
                            bas_productType = Col_Str(dr, "bas_productType", 0)
                            bas_startOfValidity = Col_date(dr, "bas_startOfValidity")
                            bas_productShortDescr = Col_Str(dr, "bas_productShortDescr", 0)
                            bas_priceOnDemand = Col_bool(dr, "bas_priceOnDemand")
                            add_minOrderQuantity = Col_dbl(dr, "add_minOrderQuantity")
                            add_minOrderUnit = Col_Str(dr, "add_minOrderUnit", 0)
                            pri_listPrice = Col_dbl(dr, "pri_listPrice")
                            pri_listPrice_basis = Col_dbl(dr, "pri_listPrice_basis")
                            pri_listPrice_ME = Col_Str(dr, "pri_listPrice_ME", 0)
                            pri_netPrice = Col_dbl(dr, "pri_netPrice")
                            pri_netPrice_basis = Col_dbl(dr, "pri_netPrice_basis")
                            pri_netPrice_ME = Col_Str(dr, "pri_netPrice_ME", 0)
                            des_shorttext1 = Col_Str(dr, "des_shorttext1", 0)
                            des_shorttext2 = Col_Str(dr, "des_shorttext2", 0)
                            des_productDescr = Col_Str(dr, "des_productDescr", 0)
                            des_marketingText = Col_Str(dr, "des_marketingText", 0)
                            pri_rrp = Col_dbl(dr, "pri_rrp")
                            pri_rrp_basis = Col_dbl(dr, "pri_rrp_basis")
                            pri_rrp_ME = Col_Str(dr, "pri_rrp_ME", 0)
                            ' Set only after every column has been copied. An exception partway
                            ' through the copy leaves some properties holding the new row and
                            ' others the old values, while NoMatch stays True.
                            NoMatch = False
                            Exit While
                        End While
                        oConn.Close()
                    Catch ex As Exception
                        ' Query and reader errors are reported here. The outer handler then only
                        ' sees errors from building the command or disposing the connection.
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' The caller ReadByFilter ignores this value and reads NoMatch again.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Read Data by filter for MySQL
    ''' </summary>
    ''' <param name="sFilter">SQLFilter</param>
    ''' <param name="sOrderBy">Sort</param>
    ''' <returns>true when found</returns>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.Read "

        Try
            ' Same reset as the OleDb branch: found only when a full row has been copied below.
            NoMatch = True
            ' As in the OleDb branch, this connection is disposed when the Using block ends.
            Dim oConn As MySql.Data.MySqlClient.MySqlConnection = dbSet.getConnMySQL
            If IsNothing(oConn) Then
                ' Returns False with NoMatch still True when no MySQL connection is available.
                Exit Function
            End If
            Using (oConn)
                Dim sSQL As String = "SELECT * FROM " & TableName

                If Len(sFilter) Then
                    ' Same * to % rewrite as the OleDb branch, so a filter string behaves the same
                    ' on both backends.
                    sFilter = Replace(sFilter, "*", "%", , , vbTextCompare)
                    sSQL = sSQL & " WHERE " & sFilter
                End If
                If Len(sOrderBy) Then
                    sSQL = sSQL & " ORDER BY " & sOrderBy
                End If
                Using oCmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, oConn)
                    Try
                        oConn.Open()
                        Dim dr As MySql.Data.MySqlClient.MySqlDataReader
                        dr = oCmd.ExecuteReader()
                        ' The column list and the conversion helper for each column mirror the
                        ' OleDb branch line for line, so a new column has to be added to both
                        ' loops.
                        While dr.Read() = True
                            IdentNr = Col_Str(dr, "IdentNr", 0)
                            LfKennz = Col_Str(dr, "LfKennz", 0)
                            supplierPid = Col_Str(dr, "supplierPid", 0)
                            gtin = Col_Str(dr, "gtin", 0)
                            manufacturerId = Col_Str(dr, "manufacturerId", 0)
                            manufacturerIdType = Col_Str(dr, "manufacturerIdType", 0)
                            manufacturerPid = Col_Str(dr, "manufacturerPid", 0)
                            basic = Col_Str(dr, "basic", 0)
                            additional = Col_Str(dr, "additional", 0)
                            prices = Col_Str(dr, "prices", 0)
                            descriptions = Col_Str(dr, "descriptions", 0)
                            logistics = Col_Str(dr, "logistics", 0)
                            sparepartlists = Col_Str(dr, "sparepartlists", 0)
                            pictures = Col_Str(dr, "pictures", 0)
                            documents = Col_Str(dr, "documents", 0)
                            GetTime_basic = Col_date(dr, "GetTime_basic")
                            GetTime_additional = Col_date(dr, "GetTime_additional")
                            GetTime_prices = Col_date(dr, "GetTime_prices")
                            GetTime_descriptions = Col_date(dr, "GetTime_descriptions")
                            GetTime_logistics = Col_date(dr, "GetTime_logistics")
                            GetTime_sparepartlists = Col_date(dr, "GetTime_sparepartlists")
                            GetTime_pictures = Col_date(dr, "GetTime_pictures")
                            GetTime_documents = Col_date(dr, "GetTime_documents")
                            bas_productType = Col_Str(dr, "bas_productType", 0)
                            bas_startOfValidity = Col_date(dr, "bas_startOfValidity")
                            bas_productShortDescr = Col_Str(dr, "bas_productShortDescr", 0)
                            bas_priceOnDemand = Col_bool(dr, "bas_priceOnDemand")
                            add_minOrderQuantity = Col_dbl(dr, "add_minOrderQuantity")
                            add_minOrderUnit = Col_Str(dr, "add_minOrderUnit", 0)
                            pri_listPrice = Col_dbl(dr, "pri_listPrice")
                            pri_listPrice_basis = Col_dbl(dr, "pri_listPrice_basis")
                            pri_listPrice_ME = Col_Str(dr, "pri_listPrice_ME", 0)
                            pri_netPrice = Col_dbl(dr, "pri_netPrice")
                            pri_netPrice_basis = Col_dbl(dr, "pri_netPrice_basis")
                            pri_netPrice_ME = Col_Str(dr, "pri_netPrice_ME", 0)
                            des_shorttext1 = Col_Str(dr, "des_shorttext1", 0)
                            des_shorttext2 = Col_Str(dr, "des_shorttext2", 0)
                            des_productDescr = Col_Str(dr, "des_productDescr", 0)
                            des_marketingText = Col_Str(dr, "des_marketingText", 0)
                            pri_rrp = Col_dbl(dr, "pri_rrp")
                            pri_rrp_basis = Col_dbl(dr, "pri_rrp_basis")
                            pri_rrp_ME = Col_Str(dr, "pri_rrp_ME", 0)
                            ' Set only after the last column has been copied, as in the OleDb
                            ' branch.
                            NoMatch = False
                            Exit While
                        End While
                        oConn.Close()

                    Catch ex As Exception
                        msgError(ex, "")
                    End Try

                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function


#Region "Insert"
    ''' <summary>
    ''' Insert
    ''' </summary>
    ''' <returns>true/false</returns>
    Public Function Insert() As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.Insert "
        Dim bOK As Boolean = False
        Try
            ' Returns whatever the chosen backend reports. An exception raised during the dispatch
            ' leaves bOK False.
            If dbSet.IsMySQL Then
                bOK = InsertMySQL()
            Else
                bOK = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function
    ''' <summary>
    ''' Insert for access
    ''' </summary>
    ''' <returns>true/false</returns>
    Private Function InsertAccess() As Boolean
        ' Writes every property as a new row. A failure such as a duplicate key is caught below
        ' and makes the method return False.
        Dim s As String = "Function Tab_ArtikelOMD.InsertAccess "
        Dim bOK As Boolean = False

        Try
            Dim oConn As OleDb.OleDbConnection = dbSet.getConnOleDB
            If IsNothing(oConn) Then
                ' Without a connection the function returns the default False.
                Exit Function
            End If

            Using (oConn)
                Dim sSQL As String
                sSQL = "INSERT INTO " & TableName
                ' Column names are bracket-quoted for Access. The ? placeholders carry no names
                ' and are bound strictly by position.
                sSQL = sSQL & " ([IdentNr], [LfKennz], [supplierPid], [gtin], [manufacturerId], [manufacturerIdType], [manufacturerPid], [basic], [additional], [prices], [descriptions], [logistics], [sparepartlists], [pictures], [documents], [GetTime_basic], [GetTime_additional], [GetTime_prices], [GetTime_descriptions], [GetTime_logistics], [GetTime_sparepartlists], [GetTime_pictures], [GetTime_documents], [bas_productType], [bas_startOfValidity], [bas_productShortDescr], [bas_priceOnDemand], [add_minOrderQuantity], [add_minOrderUnit], [pri_listPrice], [pri_listPrice_basis], [pri_listPrice_ME], [pri_netPrice], [pri_netPrice_basis], [pri_netPrice_ME], [des_shorttext1], [des_shorttext2], [des_productDescr], [des_marketingText], [pri_rrp], [pri_rrp_basis], [pri_rrp_ME]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                ' OleDb ignores the "@name" given to each parameter and binds them in the order
                ' they are added. This list must therefore follow the column list above exactly,
                ' and inserting a column means inserting its parameter in the same slot.
                Using oCmd As New OleDb.OleDbCommand(sSQL, oConn)
                    ' Short text values pass through c_left with a width for each column: 20 for
                    ' IdentNr, 4 for LfKennz, 30 for the supplier and manufacturer ids, 10 for
                    ' manufacturerIdType.
                    oCmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = c_left(IdentNr, 20)
                    oCmd.Parameters.Add("@LfKennz", OleDb.OleDbType.VarChar).Value = c_left(LfKennz, 4)
                    oCmd.Parameters.Add("@supplierPid", OleDb.OleDbType.VarChar).Value = c_left(supplierPid, 30)
                    oCmd.Parameters.Add("@gtin", OleDb.OleDbType.VarChar).Value = c_left(gtin, 20)
                    oCmd.Parameters.Add("@manufacturerId", OleDb.OleDbType.VarChar).Value = c_left(manufacturerId, 30)
                    oCmd.Parameters.Add("@manufacturerIdType", OleDb.OleDbType.VarChar).Value = c_left(manufacturerIdType, 10)
                    oCmd.Parameters.Add("@manufacturerPid", OleDb.OleDbType.VarChar).Value = c_left(manufacturerPid, 30)
                    ' LongVarChar is used for the long section texts, which get no width.
                    oCmd.Parameters.Add("@basic", OleDb.OleDbType.LongVarChar).Value = basic
                    oCmd.Parameters.Add("@additional", OleDb.OleDbType.LongVarChar).Value = additional
                    oCmd.Parameters.Add("@prices", OleDb.OleDbType.LongVarChar).Value = prices
                    oCmd.Parameters.Add("@descriptions", OleDb.OleDbType.LongVarChar).Value = descriptions
                    oCmd.Parameters.Add("@logistics", OleDb.OleDbType.LongVarChar).Value = logistics
                    oCmd.Parameters.Add("@sparepartlists", OleDb.OleDbType.LongVarChar).Value = sparepartlists
                    oCmd.Parameters.Add("@pictures", OleDb.OleDbType.LongVarChar).Value = pictures
                    oCmd.Parameters.Add("@documents", OleDb.OleDbType.LongVarChar).Value = documents
                    ' CmdPars_AddDate adds the Date parameter, and its call must stay at this
                    ' position in the sequence so that it lines up with the GetTime_basic
                    ' placeholder.
                    CmdPars_AddDate(oCmd, "GetTime_basic", GetTime_basic)
                    CmdPars_AddDate(oCmd, "GetTime_additional", GetTime_additional)
                    CmdPars_AddDate(oCmd, "GetTime_prices", GetTime_prices)
                    CmdPars_AddDate(oCmd, "GetTime_descriptions", GetTime_descriptions)
                    CmdPars_AddDate(oCmd, "GetTime_logistics", GetTime_logistics)
                    CmdPars_AddDate(oCmd, "GetTime_sparepartlists", GetTime_sparepartlists)
                    CmdPars_AddDate(oCmd, "GetTime_pictures", GetTime_pictures)
                    CmdPars_AddDate(oCmd, "GetTime_documents", GetTime_documents)
                    oCmd.Parameters.Add("@bas_productType", OleDb.OleDbType.VarChar).Value = c_left(bas_productType, 50)
                    CmdPars_AddDate(oCmd, "bas_startOfValidity", bas_startOfValidity)
                    oCmd.Parameters.Add("@bas_productShortDescr", OleDb.OleDbType.VarChar).Value = c_left(bas_productShortDescr, 255)
                    ' Bound as an OleDb Boolean for the bas_priceOnDemand column.
                    oCmd.Parameters.Add("@bas_priceOnDemand", OleDb.OleDbType.Boolean).Value = bas_priceOnDemand
                    oCmd.Parameters.Add("@add_minOrderQuantity", OleDb.OleDbType.Double).Value = add_minOrderQuantity
                    oCmd.Parameters.Add("@add_minOrderUnit", OleDb.OleDbType.VarChar).Value = c_left(add_minOrderUnit, 20)
                    oCmd.Parameters.Add("@pri_listPrice", OleDb.OleDbType.Double).Value = pri_listPrice
                    oCmd.Parameters.Add("@pri_listPrice_basis", OleDb.OleDbType.Double).Value = pri_listPrice_basis
                    oCmd.Parameters.Add("@pri_listPrice_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_listPrice_ME, 10)
                    oCmd.Parameters.Add("@pri_netPrice", OleDb.OleDbType.Double).Value = pri_netPrice
                    oCmd.Parameters.Add("@pri_netPrice_basis", OleDb.OleDbType.Double).Value = pri_netPrice_basis
                    oCmd.Parameters.Add("@pri_netPrice_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_netPrice_ME, 10)
                    oCmd.Parameters.Add("@des_shorttext1", OleDb.OleDbType.VarChar).Value = c_left(des_shorttext1, 50)
                    oCmd.Parameters.Add("@des_shorttext2", OleDb.OleDbType.VarChar).Value = c_left(des_shorttext2, 50)
                    oCmd.Parameters.Add("@des_productDescr", OleDb.OleDbType.LongVarChar).Value = des_productDescr
                    oCmd.Parameters.Add("@des_marketingText", OleDb.OleDbType.LongVarChar).Value = des_marketingText
                    oCmd.Parameters.Add("@pri_rrp", OleDb.OleDbType.Double).Value = pri_rrp
                    oCmd.Parameters.Add("@pri_rrp_basis", OleDb.OleDbType.Double).Value = pri_rrp_basis
                    oCmd.Parameters.Add("@pri_rrp_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_rrp_ME, 10)
                    Try
                        oConn.Open()
                        ' Any result of ExecuteScalar is discarded. Success is judged only by the
                        ' absence of an exception.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        ' State 0 is ConnectionState.Closed, so only a connection that did open is
                        ' closed before the error is reported.
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Inset for MySQL
    ''' </summary>
    ''' <returns>true/false</returns>
    Private Function InsertMySQL() As Boolean
        ' MySQL counterpart of InsertAccess. Parameters are named here, so they bind by name and
        ' not by the order they are added.
        Dim s As String = "Function Tab_ArtikelOMD.InsertMySQL "
        Dim bOK As Boolean = False

        Try
            Dim oConn As MySql.Data.MySqlClient.MySqlConnection = dbSet.getConnMySQL
            If IsNothing(oConn) Then
                Exit Function
            End If
            Using (oConn)
                Dim sSQL As String
                sSQL = "INSERT INTO " & TableName
                ' Backticks quote the column names for MySQL. Each @name in the VALUES list must
                ' match the name of a parameter added below.
                sSQL = sSQL & " (`IdentNr`, `LfKennz`, `supplierPid`, `gtin`, `manufacturerId`, `manufacturerIdType`, `manufacturerPid`, `basic`, `additional`, `prices`, `descriptions`, `logistics`, `sparepartlists`, `pictures`, `documents`, `GetTime_basic`, `GetTime_additional`, `GetTime_prices`, `GetTime_descriptions`, `GetTime_logistics`, `GetTime_sparepartlists`, `GetTime_pictures`, `GetTime_documents`, `bas_productType`, `bas_startOfValidity`, `bas_productShortDescr`, `bas_priceOnDemand`, `add_minOrderQuantity`, `add_minOrderUnit`, `pri_listPrice`, `pri_listPrice_basis`, `pri_listPrice_ME`, `pri_netPrice`, `pri_netPrice_basis`, `pri_netPrice_ME`, `des_shorttext1`, `des_shorttext2`, `des_productDescr`, `des_marketingText`, `pri_rrp`, `pri_rrp_basis`, `pri_rrp_ME`) "
                sSQL = sSQL & "VALUES (@IdentNr, @LfKennz, @supplierPid, @gtin, @manufacturerId, @manufacturerIdType, @manufacturerPid, @basic, @additional, @prices, @descriptions, @logistics, @sparepartlists, @pictures, @documents, @GetTime_basic, @GetTime_additional, @GetTime_prices, @GetTime_descriptions, @GetTime_logistics, @GetTime_sparepartlists, @GetTime_pictures, @GetTime_documents, @bas_productType, @bas_startOfValidity, @bas_productShortDescr, @bas_priceOnDemand, @add_minOrderQuantity, @add_minOrderUnit, @pri_listPrice, @pri_listPrice_basis, @pri_listPrice_ME, @pri_netPrice, @pri_netPrice_basis, @pri_netPrice_ME, @des_shorttext1, @des_shorttext2, @des_productDescr, @des_marketingText, @pri_rrp, @pri_rrp_basis, @pri_rrp_ME)"

                Using oCmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, oConn)
                    ' AddWithValue infers the MySQL type from the .NET value: String for texts,
                    ' Double for numbers, Boolean for bas_priceOnDemand. The same c_left widths as
                    ' in the OleDb branch are used.
                    oCmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))
                    oCmd.Parameters.AddWithValue("@LfKennz", c_left(LfKennz, 4))
                    oCmd.Parameters.AddWithValue("@supplierPid", c_left(supplierPid, 30))
                    oCmd.Parameters.AddWithValue("@gtin", c_left(gtin, 20))
                    oCmd.Parameters.AddWithValue("@manufacturerId", c_left(manufacturerId, 30))
                    oCmd.Parameters.AddWithValue("@manufacturerIdType", c_left(manufacturerIdType, 10))
                    oCmd.Parameters.AddWithValue("@manufacturerPid", c_left(manufacturerPid, 30))
                    oCmd.Parameters.AddWithValue("@basic", basic)
                    oCmd.Parameters.AddWithValue("@additional", additional)
                    oCmd.Parameters.AddWithValue("@prices", prices)
                    oCmd.Parameters.AddWithValue("@descriptions", descriptions)
                    oCmd.Parameters.AddWithValue("@logistics", logistics)
                    oCmd.Parameters.AddWithValue("@sparepartlists", sparepartlists)
                    oCmd.Parameters.AddWithValue("@pictures", pictures)
                    oCmd.Parameters.AddWithValue("@documents", documents)
                    ' CmdPars_AddDate is called with a MySqlCommand here. The column name is
                    ' passed without the @ sign, as in the OleDb branch.
                    CmdPars_AddDate(oCmd, "GetTime_basic", GetTime_basic)
                    CmdPars_AddDate(oCmd, "GetTime_additional", GetTime_additional)
                    CmdPars_AddDate(oCmd, "GetTime_prices", GetTime_prices)
                    CmdPars_AddDate(oCmd, "GetTime_descriptions", GetTime_descriptions)
                    CmdPars_AddDate(oCmd, "GetTime_logistics", GetTime_logistics)
                    CmdPars_AddDate(oCmd, "GetTime_sparepartlists", GetTime_sparepartlists)
                    CmdPars_AddDate(oCmd, "GetTime_pictures", GetTime_pictures)
                    CmdPars_AddDate(oCmd, "GetTime_documents", GetTime_documents)
                    oCmd.Parameters.AddWithValue("@bas_productType", c_left(bas_productType, 50))
                    CmdPars_AddDate(oCmd, "bas_startOfValidity", bas_startOfValidity)
                    oCmd.Parameters.AddWithValue("@bas_productShortDescr", c_left(bas_productShortDescr, 255))
                    oCmd.Parameters.AddWithValue("@bas_priceOnDemand", bas_priceOnDemand)
                    oCmd.Parameters.AddWithValue("@add_minOrderQuantity", add_minOrderQuantity)
                    oCmd.Parameters.AddWithValue("@add_minOrderUnit", c_left(add_minOrderUnit, 20))
                    oCmd.Parameters.AddWithValue("@pri_listPrice", pri_listPrice)
                    oCmd.Parameters.AddWithValue("@pri_listPrice_basis", pri_listPrice_basis)
                    oCmd.Parameters.AddWithValue("@pri_listPrice_ME", c_left(pri_listPrice_ME, 10))
                    oCmd.Parameters.AddWithValue("@pri_netPrice", pri_netPrice)
                    oCmd.Parameters.AddWithValue("@pri_netPrice_basis", pri_netPrice_basis)
                    oCmd.Parameters.AddWithValue("@pri_netPrice_ME", c_left(pri_netPrice_ME, 10))
                    oCmd.Parameters.AddWithValue("@des_shorttext1", c_left(des_shorttext1, 50))
                    oCmd.Parameters.AddWithValue("@des_shorttext2", c_left(des_shorttext2, 50))
                    oCmd.Parameters.AddWithValue("@des_productDescr", des_productDescr)
                    oCmd.Parameters.AddWithValue("@des_marketingText", des_marketingText)
                    oCmd.Parameters.AddWithValue("@pri_rrp", pri_rrp)
                    oCmd.Parameters.AddWithValue("@pri_rrp_basis", pri_rrp_basis)
                    oCmd.Parameters.AddWithValue("@pri_rrp_ME", c_left(pri_rrp_ME, 10))
                    Try
                        oConn.Open()
                        ' As with OleDb, the scalar result is discarded and only an exception
                        ' makes the insert count as failed.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        ' Closes only a connection that did open; 0 is ConnectionState.Closed.
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Update
    ''' </summary>
    ''' <returns>true/false</returns>
    Public Function Update() As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.Update "
        Dim bOK As Boolean = False
        Try
            ' Same per-call dispatch as Insert. Returns False when the dispatch itself throws.
            If dbSet.IsMySQL Then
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
    ''' Update for acess
    ''' </summary>
    ''' <returns>true/false</returns>
    Public Function UpdateAccess() As Boolean
        ' Overwrites every non-key column of the row whose IdentNr equals the property value. All
        ' columns are written even if only one property changed.
        Dim s As String = "Function Tab_ArtikelOMD.Update "
        Dim bOK As Boolean = False

        Try
            Dim oConn As OleDb.OleDbConnection = dbSet.getConnOleDB
            If IsNothing(oConn) Then
                ' Returns the default False when no OleDb connection is available.
                Exit Function
            End If

            Using (oConn)
                Dim sSQL As String
                sSQL = "UPDATE " & TableName
                ' IdentNr is left out of the SET list and used only in the WHERE clause, so the
                ' key itself is never rewritten.
                sSQL = sSQL & " SET  [LfKennz] = ?, [supplierPid] = ?, [gtin] = ?, [manufacturerId] = ?, [manufacturerIdType] = ?, [manufacturerPid] = ?, [basic] = ?, [additional] = ?, [prices] = ?, [descriptions] = ?, [logistics] = ?, [sparepartlists] = ?, [pictures] = ?, [documents] = ?, [GetTime_basic] = ?, [GetTime_additional] = ?, [GetTime_prices] = ?, [GetTime_descriptions] = ?, [GetTime_logistics] = ?, [GetTime_sparepartlists] = ?, [GetTime_pictures] = ?, [GetTime_documents] = ?, [bas_productType] = ?, [bas_startOfValidity] = ?, [bas_productShortDescr] = ?, [bas_priceOnDemand] = ?, [add_minOrderQuantity] = ?, [add_minOrderUnit] = ?, [pri_listPrice] = ?, [pri_listPrice_basis] = ?, [pri_listPrice_ME] = ?, [pri_netPrice] = ?, [pri_netPrice_basis] = ?, [pri_netPrice_ME] = ?, [des_shorttext1] = ?, [des_shorttext2] = ?, [des_productDescr] = ?, [des_marketingText] = ?, [pri_rrp] = ?, [pri_rrp_basis] = ?, [pri_rrp_ME] = ? "
                ' The key placeholder comes last, so its parameter has to be added last below.
                sSQL = sSQL & " WHERE IdentNr = ?"

                Using oCmd As New OleDb.OleDbCommand(sSQL, oConn)
                    ' Positional binding again: the order from LfKennz to pri_rrp_ME must follow
                    ' the SET list exactly.
                    oCmd.Parameters.Add("@LfKennz", OleDb.OleDbType.VarChar).Value = c_left(LfKennz, 4)
                    oCmd.Parameters.Add("@supplierPid", OleDb.OleDbType.VarChar).Value = c_left(supplierPid, 30)
                    oCmd.Parameters.Add("@gtin", OleDb.OleDbType.VarChar).Value = c_left(gtin, 20)
                    oCmd.Parameters.Add("@manufacturerId", OleDb.OleDbType.VarChar).Value = c_left(manufacturerId, 30)
                    oCmd.Parameters.Add("@manufacturerIdType", OleDb.OleDbType.VarChar).Value = c_left(manufacturerIdType, 10)
                    oCmd.Parameters.Add("@manufacturerPid", OleDb.OleDbType.VarChar).Value = c_left(manufacturerPid, 30)
                    oCmd.Parameters.Add("@basic", OleDb.OleDbType.LongVarChar).Value = basic
                    oCmd.Parameters.Add("@additional", OleDb.OleDbType.LongVarChar).Value = additional
                    oCmd.Parameters.Add("@prices", OleDb.OleDbType.LongVarChar).Value = prices
                    oCmd.Parameters.Add("@descriptions", OleDb.OleDbType.LongVarChar).Value = descriptions
                    oCmd.Parameters.Add("@logistics", OleDb.OleDbType.LongVarChar).Value = logistics
                    oCmd.Parameters.Add("@sparepartlists", OleDb.OleDbType.LongVarChar).Value = sparepartlists
                    oCmd.Parameters.Add("@pictures", OleDb.OleDbType.LongVarChar).Value = pictures
                    oCmd.Parameters.Add("@documents", OleDb.OleDbType.LongVarChar).Value = documents
                    CmdPars_AddDate(oCmd, "GetTime_basic", GetTime_basic)
                    CmdPars_AddDate(oCmd, "GetTime_additional", GetTime_additional)
                    CmdPars_AddDate(oCmd, "GetTime_prices", GetTime_prices)
                    CmdPars_AddDate(oCmd, "GetTime_descriptions", GetTime_descriptions)
                    CmdPars_AddDate(oCmd, "GetTime_logistics", GetTime_logistics)
                    CmdPars_AddDate(oCmd, "GetTime_sparepartlists", GetTime_sparepartlists)
                    CmdPars_AddDate(oCmd, "GetTime_pictures", GetTime_pictures)
                    CmdPars_AddDate(oCmd, "GetTime_documents", GetTime_documents)
                    oCmd.Parameters.Add("@bas_productType", OleDb.OleDbType.VarChar).Value = c_left(bas_productType, 50)
                    CmdPars_AddDate(oCmd, "bas_startOfValidity", bas_startOfValidity)
                    oCmd.Parameters.Add("@bas_productShortDescr", OleDb.OleDbType.VarChar).Value = c_left(bas_productShortDescr, 255)
                    oCmd.Parameters.Add("@bas_priceOnDemand", OleDb.OleDbType.Boolean).Value = bas_priceOnDemand
                    oCmd.Parameters.Add("@add_minOrderQuantity", OleDb.OleDbType.Double).Value = add_minOrderQuantity
                    oCmd.Parameters.Add("@add_minOrderUnit", OleDb.OleDbType.VarChar).Value = c_left(add_minOrderUnit, 20)
                    oCmd.Parameters.Add("@pri_listPrice", OleDb.OleDbType.Double).Value = pri_listPrice
                    oCmd.Parameters.Add("@pri_listPrice_basis", OleDb.OleDbType.Double).Value = pri_listPrice_basis
                    oCmd.Parameters.Add("@pri_listPrice_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_listPrice_ME, 10)
                    oCmd.Parameters.Add("@pri_netPrice", OleDb.OleDbType.Double).Value = pri_netPrice
                    oCmd.Parameters.Add("@pri_netPrice_basis", OleDb.OleDbType.Double).Value = pri_netPrice_basis
                    oCmd.Parameters.Add("@pri_netPrice_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_netPrice_ME, 10)
                    oCmd.Parameters.Add("@des_shorttext1", OleDb.OleDbType.VarChar).Value = c_left(des_shorttext1, 50)
                    oCmd.Parameters.Add("@des_shorttext2", OleDb.OleDbType.VarChar).Value = c_left(des_shorttext2, 50)
                    oCmd.Parameters.Add("@des_productDescr", OleDb.OleDbType.LongVarChar).Value = des_productDescr
                    oCmd.Parameters.Add("@des_marketingText", OleDb.OleDbType.LongVarChar).Value = des_marketingText
                    oCmd.Parameters.Add("@pri_rrp", OleDb.OleDbType.Double).Value = pri_rrp
                    oCmd.Parameters.Add("@pri_rrp_basis", OleDb.OleDbType.Double).Value = pri_rrp_basis
                    oCmd.Parameters.Add("@pri_rrp_ME", OleDb.OleDbType.VarChar).Value = c_left(pri_rrp_ME, 10)
                    ' Added last to fill the WHERE placeholder. It is bound without c_left, so the
                    ' comparison uses the full property value.
                    oCmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = IdentNr
                    Try
                        oConn.Open()
                        ' ExecuteScalar does not report the number of affected rows. An IdentNr
                        ' that matches no row therefore still leads to a True result.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Update by MySQL
    ''' </summary>
    ''' <returns>true/false</returns>
    Private Function UpdateMySQL() As Boolean
        ' MySQL counterpart of UpdateAccess, with named parameters, so the order in which they are
        ' added does not matter.
        Dim s As String = "Function Tab_ArtikelOMD.Update "
        Dim bOK As Boolean = False

        Try
            Dim oConn As MySql.Data.MySqlClient.MySqlConnection = dbSet.getConnMySQL
            If IsNothing(oConn) Then
                Exit Function
            End If

            Using (oConn)
                Dim sSQL As String
                sSQL = "UPDATE " & TableName
                ' Each `column`=@column pair must match the name of a parameter added below. A
                ' misspelt name there makes the statement fail, and the method then returns False.
                sSQL = sSQL & " SET  `LfKennz`=@LfKennz, `supplierPid`=@supplierPid, `gtin`=@gtin, `manufacturerId`=@manufacturerId, `manufacturerIdType`=@manufacturerIdType, `manufacturerPid`=@manufacturerPid, `basic`=@basic, `additional`=@additional, `prices`=@prices, `descriptions`=@descriptions, `logistics`=@logistics, `sparepartlists`=@sparepartlists, `pictures`=@pictures, `documents`=@documents, `GetTime_basic`=@GetTime_basic, `GetTime_additional`=@GetTime_additional, `GetTime_prices`=@GetTime_prices, `GetTime_descriptions`=@GetTime_descriptions, `GetTime_logistics`=@GetTime_logistics, `GetTime_sparepartlists`=@GetTime_sparepartlists, `GetTime_pictures`=@GetTime_pictures, `GetTime_documents`=@GetTime_documents, `bas_productType`=@bas_productType, `bas_startOfValidity`=@bas_startOfValidity, `bas_productShortDescr`=@bas_productShortDescr, `bas_priceOnDemand`=@bas_priceOnDemand, `add_minOrderQuantity`=@add_minOrderQuantity, `add_minOrderUnit`=@add_minOrderUnit, `pri_listPrice`=@pri_listPrice, `pri_listPrice_basis`=@pri_listPrice_basis, `pri_listPrice_ME`=@pri_listPrice_ME, `pri_netPrice`=@pri_netPrice, `pri_netPrice_basis`=@pri_netPrice_basis, `pri_netPrice_ME`=@pri_netPrice_ME, `des_shorttext1`=@des_shorttext1, `des_shorttext2`=@des_shorttext2, `des_productDescr`=@des_productDescr, `des_marketingText`=@des_marketingText, `pri_rrp`=@pri_rrp, `pri_rrp_basis`=@pri_rrp_basis, `pri_rrp_ME`=@pri_rrp_ME "
                sSQL = sSQL & " WHERE IdentNr = @IdentNr"

                Using oCmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, oConn)
                    oCmd.Parameters.AddWithValue("@LfKennz", c_left(LfKennz, 4))
                    oCmd.Parameters.AddWithValue("@supplierPid", c_left(supplierPid, 30))
                    oCmd.Parameters.AddWithValue("@gtin", c_left(gtin, 20))
                    oCmd.Parameters.AddWithValue("@manufacturerId", c_left(manufacturerId, 30))
                    oCmd.Parameters.AddWithValue("@manufacturerIdType", c_left(manufacturerIdType, 10))
                    oCmd.Parameters.AddWithValue("@manufacturerPid", c_left(manufacturerPid, 30))
                    oCmd.Parameters.AddWithValue("@basic", basic)
                    oCmd.Parameters.AddWithValue("@additional", additional)
                    oCmd.Parameters.AddWithValue("@prices", prices)
                    oCmd.Parameters.AddWithValue("@descriptions", descriptions)
                    oCmd.Parameters.AddWithValue("@logistics", logistics)
                    oCmd.Parameters.AddWithValue("@sparepartlists", sparepartlists)
                    oCmd.Parameters.AddWithValue("@pictures", pictures)
                    oCmd.Parameters.AddWithValue("@documents", documents)
                    CmdPars_AddDate(oCmd, "GetTime_basic", GetTime_basic)
                    CmdPars_AddDate(oCmd, "GetTime_additional", GetTime_additional)
                    CmdPars_AddDate(oCmd, "GetTime_prices", GetTime_prices)
                    CmdPars_AddDate(oCmd, "GetTime_descriptions", GetTime_descriptions)
                    CmdPars_AddDate(oCmd, "GetTime_logistics", GetTime_logistics)
                    CmdPars_AddDate(oCmd, "GetTime_sparepartlists", GetTime_sparepartlists)
                    CmdPars_AddDate(oCmd, "GetTime_pictures", GetTime_pictures)
                    CmdPars_AddDate(oCmd, "GetTime_documents", GetTime_documents)
                    oCmd.Parameters.AddWithValue("@bas_productType", c_left(bas_productType, 50))
                    CmdPars_AddDate(oCmd, "bas_startOfValidity", bas_startOfValidity)
                    oCmd.Parameters.AddWithValue("@bas_productShortDescr", c_left(bas_productShortDescr, 255))
                    oCmd.Parameters.AddWithValue("@bas_priceOnDemand", bas_priceOnDemand)
                    oCmd.Parameters.AddWithValue("@add_minOrderQuantity", add_minOrderQuantity)
                    oCmd.Parameters.AddWithValue("@add_minOrderUnit", c_left(add_minOrderUnit, 20))
                    oCmd.Parameters.AddWithValue("@pri_listPrice", pri_listPrice)
                    oCmd.Parameters.AddWithValue("@pri_listPrice_basis", pri_listPrice_basis)
                    oCmd.Parameters.AddWithValue("@pri_listPrice_ME", c_left(pri_listPrice_ME, 10))
                    oCmd.Parameters.AddWithValue("@pri_netPrice", pri_netPrice)
                    oCmd.Parameters.AddWithValue("@pri_netPrice_basis", pri_netPrice_basis)
                    oCmd.Parameters.AddWithValue("@pri_netPrice_ME", c_left(pri_netPrice_ME, 10))
                    oCmd.Parameters.AddWithValue("@des_shorttext1", c_left(des_shorttext1, 50))
                    oCmd.Parameters.AddWithValue("@des_shorttext2", c_left(des_shorttext2, 50))
                    oCmd.Parameters.AddWithValue("@des_productDescr", des_productDescr)
                    oCmd.Parameters.AddWithValue("@des_marketingText", des_marketingText)
                    oCmd.Parameters.AddWithValue("@pri_rrp", pri_rrp)
                    oCmd.Parameters.AddWithValue("@pri_rrp_basis", pri_rrp_basis)
                    oCmd.Parameters.AddWithValue("@pri_rrp_ME", c_left(pri_rrp_ME, 10))
                    ' Binds the key named in the WHERE clause. As in the OleDb branch it is passed
                    ' without c_left.
                    oCmd.Parameters.AddWithValue("@IdentNr", IdentNr)
                    Try
                        oConn.Open()
                        ' Returns True even when no row has the given IdentNr, because success
                        ' means only that no exception was thrown.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Delete by Filter
    ''' </summary>
    ''' <param name="sFilter">SQL Filter</param>
    ''' <returns>true/false</returns>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim s As String = "Function Tab_ArtikelOMD.DeleteByFilter "
        Dim bOK As Boolean = False
        Try
            ' Same per-call dispatch as Insert and Update. The filter reaches the backend
            ' unchanged.
            If dbSet.IsMySQL Then
                bOK = DeleteByFilterMySQL(sFilter)
            Else
                bOK = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function
    ''' <summary>
    ''' Delete by Filter with access
    ''' </summary>
    ''' <param name="sFilter">SQL Filter</param>
    ''' <returns>true/false</returns>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        ' Deletes every row matching a caller-supplied condition. Unlike ReadByFilter, it does not
        ' rewrite * to %.
        Dim s As String = "Function Tab_ArtikelOMD.DeleteByFilterMySQL "
        Dim bOK As Boolean = False
        Try
            Dim oConn As OleDb.OleDbConnection = dbSet.getConnOleDB
            If IsNothing(oConn) Then
                ' Returns the default False when no OleDb connection is available.
                Exit Function
            End If

            Using (oConn)
                Dim sSQL As String
                ' The filter is appended verbatim after WHERE. An empty filter leaves a bare
                ' WHERE, the statement fails and the method returns False. Passing
                ' IdentNrFilter-style text such as IdentNr = 'A1' removes just that key.
                sSQL = "Delete from " & TableName & " where " & sFilter
                Using oCmd As New OleDb.OleDbCommand(sSQL, oConn)
                    Try
                        oConn.Open()
                        ' The scalar result is discarded. True means only that the DELETE ran,
                        ' even when it matched no row.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        ' Closes the connection only if it was opened before the failure.
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function


    ''' <summary>
    ''' Delete by Filter with MySQL
    ''' </summary>
    ''' <param name="sFilter">SQL Filter</param>
    ''' <returns>true/false</returns>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        ' MySQL counterpart of DeleteByFilterAccess, with the same verbatim filter and the same
        ' meaning of the result.
        Dim s As String = "Function Tab_ArtikelOMD.DeleteByFilterAccess "
        Dim bOK As Boolean = False
        Try
            Dim oConn As MySql.Data.MySqlClient.MySqlConnection = dbSet.getConnMySQL
            If IsNothing(oConn) Then
                ' Returns the default False when no MySQL connection is available.
                Exit Function
            End If

            Using (oConn)
                Dim sSQL As String
                ' The filter goes into the statement verbatim here too, so the caller must quote
                ' and escape values itself. IdentNrFilter does that only for a single IdentNr.
                sSQL = "Delete  from " & TableName & " where " & sFilter
                Using oCmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, oConn)
                    Try
                        oConn.Open()
                        ' Success is again judged only by the absence of an exception, not by the
                        ' number of rows deleted.
                        oCmd.ExecuteScalar()
                        oConn.Close()
                        bOK = True
                    Catch ex As Exception
                        If oConn.State <> 0 Then oConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

#End Region

End Class
