''' <summary>
''' Tab_eTermin_Mitarb_Base record with a lookup from calendar ID to MitarbNr.
''' </summary>
Public Class Tab_eTermin_Mitarb
    Inherits Tab_eTermin_Mitarb_Base
    Public Sub New()
    End Sub

    Public Sub New(_MitarbNr As Integer)
        MyBase.New(_MitarbNr)
    End Sub

    ''' <summary>
    ''' Returns MitarbNr when ReadByFilter reports a match for that CalendarID, otherwise keeps 0,
    ''' also after an error.
    ''' </summary>
    Public Shared Function getMitarbNr(iCalendarID As Integer) As Integer
        getMitarbNr = 0
        Try
            Dim oRec = New Tab_eTermin_Mitarb()
            If oRec.ReadByFilter("CalendarID = " & iCalendarID, "") Then
                getMitarbNr = oRec.MitarbNr
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Function
End Class
