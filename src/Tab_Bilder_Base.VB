Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_Bilder_Base
	''' <summary>
	''' DB-GRP (MATERIAL, APP, BELEG, BRIEFE, EBAY, SET, SONST, USER, WARENWIRTSCHAFT)
	''' </summary>
	Public Property DBGrp As String
	''' <summary>
	''' TableName
	''' </summary>
	Public Property TableName As String

	''' <summary>
	''' Read by Filter kein Datensatz gefunden
	''' </summary>
	Public Property NoMatch As Boolean

	Public Property ID As Integer
	'*** Table dependend fields ***
	Public Property BildGrp As String
	Public Property BildName As String
	Public Property BildNameUser As String
	Public Property BildPfad As String
	Public Property BildType As String
	Public Property KzExtern As Boolean
	Public Property Beschreibung As String
	Public Property Size As Double
	Public Property KzSync As Boolean

	Sub New()
		'* Members Init */
		DBGrp = "MATERIAL"
		TableName = "Bilder"
		NoMatch = False
		ID = 0
		BildGrp = ""
		BildName = ""
		BildNameUser = ""
		BildPfad = ""
		BildType = ""
		KzExtern = False
		Beschreibung = ""
		Size = 0.0
		KzSync = False

		'*** Init ***
		DB_Check_Init(DBGrp)
	End Sub

	Public Sub New(_ID As Integer)
		'* Members Init */
		DBGrp = "MATERIAL"
		TableName = "Bilder"
		NoMatch = False
		ID = 0
		BildGrp = ""
		BildName = ""
		BildNameUser = ""
		BildPfad = ""
		BildType = ""
		KzExtern = False
		Beschreibung = ""
		Size = 0.0
		KzSync = False

		Dim Funcname As String = "Sub Tab_Bilder.new "

		Try
			'*** Init ***
			DB_Check_Init(DBGrp)
			ID = _ID
			Dim sFilter As String = "ID = " & ID
			ReadByFilter(sFilter)

		Catch ex As Exception
			NoMatch = True
			Call msgError(ex)
		End Try
	End Sub

	''' <summary>
	''' Read one Record
	''' </summary>
	''' <param name="_ID"></param>
	Public Function Read(_ID As Integer) As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Read "

		Try
			ID = _ID
			Dim sFilter As String = "ID = " & ID
			ReadByFilter(sFilter)

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return Not NoMatch
	End Function
	''' <summary>
	''' Read by Filter
	''' </summary>
	''' <param name="sFilter"></param>
	''' <returns></returns>
	Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim Funcname As String = "Function Tab_Bilder.ReadByFilter " & sFilter

		Try
			If dbMaterial.IsMySQL Then
				ReadByFilterMySQL(sFilter, sOrderBy)
			Else
				ReadByFilterAccess(sFilter, sOrderBy)
			End If
		Catch ex As Exception
			Call msgError(ex)
		End Try

		Return Not NoMatch
	End Function
	Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim Funcname As String = "Function Tab_Bilder.ReadByFilterAccess " & sFilter

		Try
			NoMatch = True
			Dim dbConn As OleDbConnection = dbMaterial.getConnOleDB
			Dim dr As OleDbDataReader
			If IsNothing(dbConn) Then Return 0
			Using dbConn
				Dim strCmd = "SELECT * FROM " & TableName
				If Len(sFilter) Then
					sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
					strCmd = strCmd & " WHERE " & sFilter
				End If
				If Len(sOrderBy) Then strCmd = strCmd & " ORDER BY " & sOrderBy
				Using sCmd As New OleDbCommand(strCmd, dbConn)
					Try
						dbConn.Open()
						dr = sCmd.ExecuteReader()
						Do While dr.Read()
							ID = Col_int(dr, "ID")
							BildGrp = Col_Str(dr, "BildGrp")
							BildName = Col_Str(dr, "BildName")
							BildNameUser = Col_Str(dr, "BildNameUser")
							BildPfad = Col_Str(dr, "BildPfad")
							BildType = Col_Str(dr, "BildType")
							KzExtern = Col_bool(dr, "KzExtern")
							Beschreibung = Col_Str(dr, "Beschreibung")
							Size = Col_dbl(dr, "Size")
							KzSync = Col_bool(dr, "KzSync")
							NoMatch = False
							Exit Do
						Loop
						dbConn.Close()

					Catch ex As Exception
						Call msgError(ex)
					End Try

				End Using
			End Using
		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return Not NoMatch
	End Function

	'*******************************************************************
	' Function Read
	' 
	'*******************************************************************
	Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Read "

		Try
			NoMatch = True
			Dim dbConn As MySqlConnection = dbMaterial.getConnMySQL
			Dim dr As MySqlDataReader

			If IsNothing(dbConn) Then Return 0
			Using dbConn
				Dim strCmd = "SELECT * FROM " & TableName

				'*** There is a Filter defined ***
				If Len(sFilter) Then
					sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
					strCmd = strCmd & " WHERE " & sFilter
				End If
				If Len(sOrderBy) Then strCmd = strCmd & " ORDER BY " & sOrderBy
				Using sCmd As New MySqlCommand(strCmd, dbConn)
					Try
						dbConn.Open()
						dr = sCmd.ExecuteReader()
						Do While dr.Read()
							ID = Col_int(dr, "ID")
							BildGrp = Col_Str(dr, "BildGrp")
							BildName = Col_Str(dr, "BildName")
							BildNameUser = Col_Str(dr, "BildNameUser")
							BildPfad = Col_Str(dr, "BildPfad")
							BildType = Col_Str(dr, "BildType")
							KzExtern = Col_bool(dr, "KzExtern")
							Beschreibung = Col_Str(dr, "Beschreibung")
							Size = Col_dbl(dr, "Size")
							KzSync = Col_bool(dr, "KzSync")
							NoMatch = False
							Exit Do
						Loop
						dbConn.Close()

					Catch ex As Exception
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return Not NoMatch
	End Function

	''' <summary>
	''' Insert one record
	''' </summary>
	Public Function Insert() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Insert "
		Dim bRC As Boolean = False
		Try
			If dbMaterial.IsMySQL Then
				bRC = InsertMySQL()
			Else
				bRC = InsertAccess()
			End If
		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
	Private Function InsertAccess() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.InsertAccess "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As OleDbConnection = dbMaterial.getConnOleDB
			If IsNothing(dbConn) Then Return False
			Using dbConn
				'******************************************************************************************************************
				Dim strCmd As String = "INSERT INTO " & TableName &
					 " ([BildGrp], [BildName], [BildNameUser], [BildPfad], [BildType], [KzExtern], [Beschreibung], [Size], [KzSync]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"

				'******************************************************************************************************************
				Using sCmd As New OleDbCommand(strCmd, dbConn)
					sCmd.Parameters.Add("@BildGrp", OleDbType.VarChar).Value = c_left(BildGrp, 40)
					sCmd.Parameters.Add("@BildName", OleDbType.VarChar).Value = c_left(BildName, 40)
					sCmd.Parameters.Add("@BildNameUser", OleDbType.VarChar).Value = c_left(BildNameUser, 50)
					sCmd.Parameters.Add("@BildPfad", OleDbType.VarChar).Value = c_left(BildPfad, 250)
					sCmd.Parameters.Add("@BildType", OleDbType.VarChar).Value = c_left(BildType, 10)
					sCmd.Parameters.Add("@KzExtern", OleDbType.Boolean).Value = KzExtern
					sCmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung
					sCmd.Parameters.Add("@Size", OleDbType.Double).Value = Size
					sCmd.Parameters.Add("@KzSync", OleDbType.Boolean).Value = KzSync
					Try
						dbConn.Open()
						sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True

					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
	Private Function InsertMySQL() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.InsertMySQL "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As MySqlConnection = dbMaterial.getConnMySQL
			If IsNothing(dbConn) Then Return False
			Using dbConn
				'******************************************************************************************************************
				Dim strCmd As String = "INSERT INTO " & TableName &
					 " (`BildGrp`, `BildName`, `BildNameUser`, `BildPfad`, `BildType`, `KzExtern`, `Beschreibung`, `Size`, `KzSync`) VALUES (@BildGrp, @BildName, @BildNameUser, @BildPfad, @BildType, @KzExtern, @Beschreibung, @Size, @KzSync)"

				'******************************************************************************************************************
				Using sCmd As New MySqlCommand(strCmd, dbConn)
					Call sCmd.Parameters.AddWithValue("@BildGrp", c_left(BildGrp, 40))
					Call sCmd.Parameters.AddWithValue("@BildName", c_left(BildName, 40))
					Call sCmd.Parameters.AddWithValue("@BildNameUser", c_left(BildNameUser, 50))
					Call sCmd.Parameters.AddWithValue("@BildPfad", c_left(BildPfad, 250))
					Call sCmd.Parameters.AddWithValue("@BildType", c_left(BildType, 10))
					Call sCmd.Parameters.AddWithValue("@KzExtern", KzExtern)
					Call sCmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
					Call sCmd.Parameters.AddWithValue("@Size", Size)
					Call sCmd.Parameters.AddWithValue("@KzSync", KzSync)
					Try
						dbConn.Open()
						sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True

					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function

	''' <summary>
	''' Update a Record
	''' </summary>
	''' <returns></returns>
	Public Function Update() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Update "
		Dim bRC As Boolean = False
		Try
			If dbMaterial.IsMySQL Then
				bRC = UpdateMySQL()
			Else
				bRC = UpdateAccess()
			End If
		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function

	''' <summary>
	''' Update a Record
	''' </summary>
	''' <returns></returns>
	Public Function UpdateAccess() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Update "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As OleDbConnection = dbMaterial.getConnOleDB
			If IsNothing(dbConn) Then Return False
			Using dbConn
				'******************************************************************************************************************
				Dim strCmd As String = "UPDATE " & TableName & " SET " &
					" [BildGrp] = ?, [BildName] = ?, [BildNameUser] = ?, [BildPfad] = ?, [BildType] = ?, [KzExtern] = ?, [Beschreibung] = ?, [Size] = ?, [KzSync] = ? " &
					" WHERE ID = " & ID
				'******************************************************************************************************************
				Using sCmd As New OleDbCommand(strCmd, dbConn)
					sCmd.Parameters.Add("@BildGrp", OleDbType.VarChar).Value = c_left(BildGrp, 40)
					sCmd.Parameters.Add("@BildName", OleDbType.VarChar).Value = c_left(BildName, 40)
					sCmd.Parameters.Add("@BildNameUser", OleDbType.VarChar).Value = c_left(BildNameUser, 50)
					sCmd.Parameters.Add("@BildPfad", OleDbType.VarChar).Value = c_left(BildPfad, 250)
					sCmd.Parameters.Add("@BildType", OleDbType.VarChar).Value = c_left(BildType, 10)
					sCmd.Parameters.Add("@KzExtern", OleDbType.Boolean).Value = KzExtern
					sCmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung
					sCmd.Parameters.Add("@Size", OleDbType.Double).Value = Size
					sCmd.Parameters.Add("@KzSync", OleDbType.Boolean).Value = KzSync

					Try
						dbConn.Open()
						sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True

					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
	Private Function UpdateMySQL() As Boolean
		Dim Funcname As String = "Function Tab_Bilder.Update "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As MySqlConnection = dbMaterial.getConnMySQL
			If IsNothing(dbConn) Then Return False
			Using dbConn
				'******************************************************************************************************************
				Dim strCmd As String = "UPDATE " & TableName & " SET " &
					" `BildGrp`=@BildGrp, `BildName`=@BildName, `BildNameUser`=@BildNameUser, `BildPfad`=@BildPfad, `BildType`=@BildType, `KzExtern`=@KzExtern, `Beschreibung`=@Beschreibung, `Size`=@Size, `KzSync`=@KzSync " &
					" WHERE ID = " & ID
				'******************************************************************************************************************
				Using sCmd As New MySqlCommand(strCmd, dbConn)
					Call sCmd.Parameters.AddWithValue("@BildGrp", c_left(BildGrp, 40))
					Call sCmd.Parameters.AddWithValue("@BildName", c_left(BildName, 40))
					Call sCmd.Parameters.AddWithValue("@BildNameUser", c_left(BildNameUser, 50))
					Call sCmd.Parameters.AddWithValue("@BildPfad", c_left(BildPfad, 250))
					Call sCmd.Parameters.AddWithValue("@BildType", c_left(BildType, 10))
					Call sCmd.Parameters.AddWithValue("@KzExtern", KzExtern)
					Call sCmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
					Call sCmd.Parameters.AddWithValue("@Size", Size)
					Call sCmd.Parameters.AddWithValue("@KzSync", KzSync)

					Try
						dbConn.Open()
						sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True

					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function


	''' <summary>
	''' Delete Record by Filter
	''' </summary>
	''' <param name="sFilter"></param>
	''' <returns></returns>
	Public Function DeleteByFilter(sFilter As String) As Boolean
		Dim Funcname As String = "Function Tab_Bilder.DeleteByFilter "
		Dim bRC As Boolean = False
		Try
			If dbMaterial.IsMySQL Then
				bRC = DeleteByFilterMySQL(sFilter)
			Else
				bRC = DeleteByFilterAccess(sFilter)
			End If
		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
	''' <summary>
	''' Delete Record by Filter
	''' </summary>
	''' <param name="sFilter"></param>
	''' <returns></returns>
	Private Function DeleteByFilterAccess(sFilter As String) As Boolean
		Dim Funcname As String = "Function Tab_Bilder.DeleteByFilterMySQL "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As OleDbConnection = dbMaterial.getConnOleDB
			If IsNothing(dbConn) Then Return False
			Using dbConn
				Dim strCmd As String = "Delete from " & TableName & " where " & sFilter
				Using sCmd As New OleDbCommand(strCmd, dbConn)
					Try
						dbConn.Open()
						Call sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True
					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
	''' <summary>
	''' Delete Record by Filter
	''' </summary>
	''' <param name="sFilter"></param>
	''' <returns></returns>
	Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
		Dim Funcname As String = "Function Tab_Bilder.DeleteByFilterAccess "
		Dim bRC As Boolean = False
		Try
			Dim dbConn As MySqlConnection = dbMaterial.getConnMySQL
			If IsNothing(dbConn) Then Return False
			Using dbConn
				Dim strCmd As String = "Delete  from " & TableName & " where " & sFilter
				Using sCmd As New MySqlCommand(strCmd, dbConn)
					Try
						dbConn.Open()
						Call sCmd.ExecuteScalar()
						dbConn.Close()
						bRC = True
					Catch ex As Exception
						If dbConn.State Then dbConn.Close()
						Call msgError(ex)
					End Try

				End Using
			End Using

		Catch ex As Exception
			Call msgError(ex)
		End Try
		Return bRC
	End Function
End Class
