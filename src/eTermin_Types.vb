Imports Newtonsoft.Json

''' <summary>
''' Requests and replies of the online booking service (eTermin) as Cmd19_eTermin uses them. The
''' request classes are never serialised: their lower-case members are the query keys. The replies
''' are JSON whose keys equal the property names.
''' </summary>
Namespace eTermin

    ''' <summary>Reply of one request: sJson stays Nothing unless a 2xx body arrived; ErrorMsg holds the error.</summary>
    Public Class apiResult
        Public Property sJson As String
        Public Property ErrorMsg As String = ""
    End Class

    Public Class Appointment_Post
        Public Property start As String = ""
        Public Property [end] As String = ""
        Public Property calendarid As Integer
        Public Property calendarname As String = ""
        Public Property notes As String = ""
        Public Property street As String = ""
        Public Property zip As String = ""
        Public Property city As String = ""
        Public Property lastname As String = ""
        Public Property phone As String = ""
    End Class

    Public Class Appointment_Put
        Inherits Appointment_Post
        Public Property id As String = ""
    End Class

    Public Class AppointmentSync_Post
        Public Property calendarid As Integer
    End Class

    Public Class AppointmentSync_Put
        Public Property calendarid As Integer
    End Class

    ''' <summary>Reply of POST and DELETE: {"ID": GUID, "IID": number, "Status": 200}.</summary>
    Public Class Appointment_Post_Resp
        Public Property ID As String = ""
        Public Property IID As Long
        Public Property Status As Integer
        ''' <summary>Throws for Nothing (a failed request), so the caller marks nothing as sent.</summary>
        Public Shared Function FromJson(s As String) As Appointment_Post_Resp
            Return JsonConvert.DeserializeObject(Of Appointment_Post_Resp)(s)
        End Function
    End Class

    ''' <summary>Reply of PUT. A failed request (Nothing) gives an empty reply with Status 0.</summary>
    Public Class Appointment_Put_Resp
        Public Property Status As Integer
        Public Shared Function FromJson(s As String) As Appointment_Put_Resp
            If String.IsNullOrEmpty(s) Then Return New Appointment_Put_Resp
            Return JsonConvert.DeserializeObject(Of Appointment_Put_Resp)(s)
        End Function
    End Class

    ''' <summary>One online appointment; ID is the IID of POST, ExternalID its GUID (ID of POST).</summary>
    Public Class Appointment
        Public Property ID As Long
        Public Property ExternalID As String = ""
        Public Property CalendarID As Integer
        Public Property StartDateTime As String = ""
        Public Property EndDateTime As String = ""
        Public Property CreationDate As String = ""
        Public Property Notes As String = ""
        Public Property SyncStatus As String = ""
        Public Property LastName As String = ""
        Public Property Street As String = ""
        Public Property ZIP As String = ""
        Public Property City As String = ""
        Public Property Phone As String = ""
        ''' <summary>Name, street, ZIP and city, phone: the non-empty ones, one a line.</summary>
        Public Function GetAdresse() As String
            Dim teile = {LastName, Street, Trim(ZIP & " " & City), Phone}
            Return String.Join(vbCrLf, teile.Where(Function(s) Len(s) > 0))
        End Function
    End Class

    ''' <summary>The reply of appointment and appointmentsync: a JSON array of Appointment.</summary>
    Public Class AppointmentList
        Public Property Items As New List(Of Appointment)
        Public Shared Function FromJson(s As String) As AppointmentList
            Return New AppointmentList With {.Items = JsonConvert.DeserializeObject(Of List(Of Appointment))(s)}
        End Function
    End Class

    Public Class Calender_Get_Resp
        ''' <summary>Read with System.Text.Json, which matches names case-sensitively: keys as written here.</summary>
        Public Class CalendarItem
            Public Property CalendarID As Integer
            Public Property CalendarName As String
        End Class
    End Class

End Namespace
