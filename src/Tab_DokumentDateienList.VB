Public Class Tab_DokumentDateienList
	Inherits Tab_DokumentDateienList_Base
	''' <summary>
	''' Dokumentenliste gefiltert
	''' </summary>
	''' <param name="sFilter"></param>
	Public Sub New(sFilter As String, Optional sOrderBy As String = "")
		MyBase.New(sFilter, sOrderBy)
	End Sub

End Class
