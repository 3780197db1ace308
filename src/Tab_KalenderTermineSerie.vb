''' <summary>
''' Loads rows of the KalenderTermineSerie table into a list of Tab_KalenderTermineSerie objects,
''' from either MySQL or Access. Constructing Tab_KalenderTermineSerieList initializes the ADRESSEN
''' database group and then calls Fill, which picks a backend from dbAdressen.IsMySQL. The chosen
''' path clears Items, builds a SELECT with an optional WHERE and ORDER BY, and hands the SQL to a
''' matching _U method. That method reads the result into a DataTable and copies each row into a new
''' object field by field. Errors are passed to msgError instead of being thrown, so callers learn
''' of failure only through the Boolean results and OK.
''' </summary>
Public Class Tab_KalenderTermineSerie
    Inherits Tab_KalenderTermineSerie_Base

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(_KalID As Integer)
        MyBase.New(_KalID)
    End Sub
End Class

Public Class Tab_KalenderTermineSerieList
    Inherits Tab_KalenderTermineSerieList_Base
    Public Sub New(ByVal sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)

    End Sub

End Class

Public MustInherit Class Tab_KalenderTermineSerieList_Base
    ''' <summary>
    ''' Read once by the constructor for DB_Check_Init, so changing it after construction does not
    ''' re-initialize anything.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Set only by Fill_MySQL and Fill_Access: it is False while a fill runs and stays False after
    ''' any failure; calling a _U method directly leaves it unchanged.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property Items As List(Of Tab_KalenderTermineSerie) = New List(Of Tab_KalenderTermineSerie)
    ''' <summary>
    ''' The list is loaded as soon as it is built. An exception from initialization or filling is
    ''' reported here rather than thrown, so callers must check OK.
    ''' </summary>
    Public Sub New(ByVal sFilter As String, Optional sOrderBy As String = "")
        Dim sSubName As String = "Sub Tab_KalenderTermineSerieList.new " + sFilter
        Try
            Call DB_Check_Init(DBGrp)
            Call Fill(sFilter, sOrderBy)
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' sFilter and sOrderBy are inserted into the SQL text as given, so they must use the chosen
    ''' backend's syntax: backtick quoting for MySQL, brackets for Access.
    ''' </summary>
    Public Function Fill(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sSubName As String = "Function Tab_KalenderTermineSerieList.Fill "
        Fill = False
        Try
            If (dbAdressen.IsMySQL) Then
                Fill = Fill_MySQL(sFilter, sOrderBy)
            Else
                Fill = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
    Private Function Fill_MySQL(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim sSubName As String = "Function Tab_KalenderTermineSerieList.Fill " + sFilter
        Fill_MySQL = False
        Try
            OK = False
            ' Clearing here makes each Fill replace the previous contents; a failed fill leaves
            ' Items empty or only partly filled.
            Items.Clear()
            Dim sSql As String = "SELECT `KalID`, `RecurrenceType`, `StartTime`, `EndTime`, `Duration`, `DayOfMonth`, `DayOfWeekMask`, `ExceptionsCount`, `Instance`, `Interval`, `MonthOfYear`, `NoEndDate`, `Occurrences`, `PatternEndDate`, `PatternStartDate`, `SerienText`, `EndOnOccurences`, `EndOnDate` " &
                        " FROM KalenderTermineSerie "
            ' For example, sFilter "KalID = 5" with sOrderBy "StartTime" produces "... FROM
            ' KalenderTermineSerie  WHERE KalID = 5 ORDER BY StartTime".
            If (c_len(sFilter) <> 0) Then
                sSql = sSql & " WHERE " & sFilter
            End If
            ' Len returns 0 for an empty string, which converts to False, so no ORDER BY clause is
            ' added.
            If Len(sOrderBy) Then
                sSql = sSql & " ORDER BY " & sOrderBy
            End If

            Fill_MySQL = Fill_MySQL_U(sSql)
            OK = Fill_MySQL
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Appends to Items without clearing it, so calling this directly adds to any rows already
    ''' loaded. The query must return every column that is read below.
    ''' </summary>
    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean

        Dim sSubName As String = "Function Tab_KalenderTermineSerieList.Fill_U "
        Fill_MySQL_U = False
        Try
            Dim dt As New DataTable
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            ' If there is no connection, the method returns False and Items is left untouched.
            If Not IsNothing(conn) Then
                If DT_FromSQL_MySQL(conn, dt, SQL, "KalenderTermineSerie", "KalenderTermineSerie") Then
                    ' If any column is absent, an exception is thrown partway through the loop;
                    ' the rows added before it remain in Items and the result is False.
                    For Each dow In dt.Rows
                        Dim dr As New Tab_KalenderTermineSerie()
                        dr.KalID = c_int(dow("KalID"))

                        dr.RecurrenceType = c_int(dow("RecurrenceType"))
                        dr.StartTime = c_Date(dow("StartTime"))
                        dr.EndTime = c_Date(dow("EndTime"))
                        dr.Duration = c_int(dow("Duration"))
                        dr.DayOfMonth = c_int(dow("DayOfMonth"))
                        dr.DayOfWeekMask = c_int(dow("DayOfWeekMask"))
                        dr.ExceptionsCount = c_int(dow("ExceptionsCount"))
                        dr.Instance = c_int(dow("Instance"))
                        dr.Interval = c_int(dow("Interval"))
                        dr.MonthOfYear = c_int(dow("MonthOfYear"))
                        dr.NoEndDate = c_bool(dow("NoEndDate"))
                        dr.Occurrences = c_int(dow("Occurrences"))
                        dr.PatternEndDate = c_Date(dow("PatternEndDate"))
                        dr.PatternStartDate = c_Date(dow("PatternStartDate"))
                        dr.SerienText = c_str(dow("SerienText"))
                        dr.EndOnOccurences = c_bool(dow("EndOnOccurences"))
                        dr.EndOnDate = c_bool(dow("EndOnDate"))

                        Items.Add(dr)
                    Next
                    ' True means only that the query ran; it is also True when no rows matched.
                    Fill_MySQL_U = True
                End If
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
    Private Function Fill_Access(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim sSubName As String = "Function Tab_KalenderTermineSerieList.Fill_Access " + sFilter
        Fill_Access = False
        Try
            OK = False
            Items.Clear()
            ' Selects the same 18 columns as the MySQL query, quoted with Access brackets instead
            ' of backticks.
            Dim sSql As String = "SELECT [KalID], [RecurrenceType], [StartTime], [EndTime], [Duration], [DayOfMonth], [DayOfWeekMask], [ExceptionsCount], [Instance], [Interval], [MonthOfYear], [NoEndDate], [Occurrences], [PatternEndDate], [PatternStartDate], [SerienText], [EndOnOccurences], [EndOnDate] " &
                        " FROM KalenderTermineSerie "
            If (c_len(sFilter) <> 0) Then
                sSql = sSql & " WHERE " & sFilter
            End If
            If Len(sOrderBy) Then
                sSql = sSql & " ORDER BY " & sOrderBy
            End If

            Fill_Access = Fill_Access_U(sSql)
            OK = Fill_Access
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Mirrors Fill_MySQL_U over an OleDb connection, with the same appending behaviour and the
    ''' same rules for success and partial failure.
    ''' </summary>
    Public Function Fill_Access_U(ByVal SQL As String) As Boolean

        Dim sSubName As String = "Function Tab_KalenderTermineSerieList.Fill_Access_U "
        Fill_Access_U = False
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(conn) Then
                If DT_FromSQL_Access(conn, dt, SQL, "KalenderTermineSerie", "KalenderTermineSerie") Then
                    For Each dow In dt.Rows
                        Dim dr As New Tab_KalenderTermineSerie()
                        dr.KalID = c_int(dow("KalID"))
                        dr.RecurrenceType = c_int(dow("RecurrenceType"))
                        dr.StartTime = c_Date(dow("StartTime"))
                        dr.EndTime = c_Date(dow("EndTime"))
                        dr.Duration = c_int(dow("Duration"))
                        dr.DayOfMonth = c_int(dow("DayOfMonth"))
                        dr.DayOfWeekMask = c_int(dow("DayOfWeekMask"))
                        dr.ExceptionsCount = c_int(dow("ExceptionsCount"))
                        dr.Instance = c_int(dow("Instance"))
                        dr.Interval = c_int(dow("Interval"))
                        dr.MonthOfYear = c_int(dow("MonthOfYear"))
                        dr.NoEndDate = c_bool(dow("NoEndDate"))
                        dr.Occurrences = c_int(dow("Occurrences"))
                        dr.PatternEndDate = c_Date(dow("PatternEndDate"))
                        dr.PatternStartDate = c_Date(dow("PatternStartDate"))
                        dr.SerienText = c_str(dow("SerienText"))
                        dr.EndOnOccurences = c_bool(dow("EndOnOccurences"))
                        dr.EndOnDate = c_bool(dow("EndOnDate"))

                        Items.Add(dr)
                    Next
                    Fill_Access_U = True
                End If
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
End Class
