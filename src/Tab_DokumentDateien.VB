Public Class Tab_DokumentDateien
	Inherits Tab_DokumentDateien_Base
	Sub New()
		MyBase.New()
	End Sub
	Sub New(_DateiNr As String)
		MyBase.New(_DateiNr)
	End Sub
	Public Shared Function ImportArtikelDoc(ByVal sQFilename As String,
		ByVal sDateiBez As String, sIdentNr As String, sGrp As String, sBeschreibung As String) As String
		Dim DateiNr As String = ""
		Try
			Dim dok As New Tab_DokumentDateien
			dok.DateiNr = GUID_Create()
			dok.DateiEndung = File_GetExt(sQFilename)
			dok.DateiName = dok.PfadZweig & dok.DateiNr & "." & dok.DateiEndung
			Dim sZFilename As String = dok.Pfad & dok.DateiName
			If File_Copy(sQFilename, sZFilename) Then
				dok.DateiBez = sDateiBez
				dok.Grp = sGrp
				dok.Beschreibung = sBeschreibung
				dok.Belegart = "Artikel"
				dok.Objekt = sIdentNr
				dok.DatumZeit = Date.Now
				dok.DateiKByte = File_getSize_KB(sQFilename)
				dok.Insert()
				DateiNr = dok.DateiNr
			End If
		Catch ex As Exception
		End Try
		Return DateiNr
	End Function

	''' <summary>
	''' Dokument Pfad
	''' </summary>
	''' <returns></returns>
	Public ReadOnly Property Pfad() As String
		Get
			Dim sPfad As String = ""
			Try
				sPfad = dbBriefe.PathMDB & "Dokumente\"
			Catch ex As Exception
			End Try
			Return sPfad
		End Get
	End Property
	''' <summary>
	''' Pfad verzweigen: Dok.Tag der Erzeugung
	''' </summary>
	''' <returns></returns>
	Public ReadOnly Property PfadZweig() As String
		Get
			Dim sPfadZweig As String = ""
			Try
				Dim Pfad As String = Me.Pfad
				sPfadZweig = Path_Create(Pfad)
				Pfad = Pfad & "Dok" & Format(Date.Today, "yyyy") & "\"
				sPfadZweig = Path_Create(Pfad)
				Pfad = Pfad & Format(Date.Today, "MM") & "-" & Format(Date.Today, "dd") & "\"
				sPfadZweig = Path_Create(Pfad)

				Dim Pfad2 As String = "Dok" & Format(Date.Today, "yyyy") & "\"
				Pfad2 = Pfad2 & Format(Date.Today, "MM") & "-" & Format(Date.Today, "dd") & "\"
				sPfadZweig = Pfad2
			Catch ex As Exception
			End Try
			Return sPfadZweig
		End Get
	End Property

End Class
