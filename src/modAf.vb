Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
''' <summary>
''' General helpers: conversions that never throw on NULL or empty values, text, dates, files and
''' folders, XML and the price calculation.
''' </summary>
Public Module modAf

#Region "Conversions"
    ''' <summary>At most iLen characters from the left; 0 = no limit; Nothing gives "".</summary>
    Public Function c_left(v As String, iLen As Integer) As String
        If v Is Nothing Then Return ""
        If iLen > 0 AndAlso v.Length > iLen Then Return v.Substring(0, iLen)
        Return v
    End Function
    Public Function c_str(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return CStr(v)
    End Function
    Public Function c_int(v As Object) As Integer
        Return CInt(Math.Round(c_dbl(v)))
    End Function
    Public Function c_lng(v As Object) As Long
        Return CLng(Math.Round(c_dbl(v)))
    End Function
    ''' <summary>Numbers as text in the invariant form ("12.5") or the German one ("12,5").</summary>
    Public Function c_dbl(v As Object) As Double
        If v Is Nothing OrElse IsDBNull(v) Then Return 0
        If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
        If Not TypeOf v Is String Then
            Try
                Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return 0
            End Try
        End If
        Dim s As String = Trim(CStr(v))
        Dim d As Double
        If s.Contains(",") AndAlso Not s.Contains(".") Then s = s.Replace(",", ".")
        If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        Return 0
    End Function
    ''' <summary>""/NULL give False; "true"/"false", numbers (-1, 1) as usual.</summary>
    Public Function c_bool(v As Object) As Boolean
        If v Is Nothing OrElse IsDBNull(v) Then Return False
        If TypeOf v Is Boolean Then Return CBool(v)
        Dim s As String = Trim(CStr(v))
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then Return b
        Return c_dbl(s) <> 0
    End Function
    ''' <summary>NULL, "" and what does not parse give getDBNullDate.</summary>
    Public Function c_Date(v As Object) As Date
        If v Is Nothing OrElse IsDBNull(v) Then Return getDBNullDate()
        If TypeOf v Is Date Then Return CDate(v)
        If TypeOf v Is TimeSpan Then Return getDBNullDate().Add(CType(v, TimeSpan))
        Dim d As Date
        If Date.TryParse(c_str(v), CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
        If Date.TryParse(c_str(v), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return getDBNullDate()
    End Function
    ''' <summary>The time of day of a Date, a TimeSpan (MySQL TIME) or a text; NULL gives 00:00.</summary>
    Public Function c_Time(v As Object) As Date?
        If TypeOf v Is TimeSpan Then Return getDBNullDate().Add(CType(v, TimeSpan))
        Return getDBNullDate().Add(c_Date(v).TimeOfDay)
    End Function
    Public Function c_len(v As Object) As Integer
        Return Len(c_str(v))
    End Function
    Public Function c_DateOnly(d As Date) As Date
        Return d.Date
    End Function
    Public Function c_DateRoundSec(v As Object) As Date
        Dim d As Date = c_Date(v)
        Return New Date(d.Ticks - d.Ticks Mod TimeSpan.TicksPerSecond, d.Kind).AddSeconds(If(d.Millisecond >= 500, 1, 0))
    End Function
    Public Function c_GUID2Str(v As Object) As String
        Return c_str(If(TypeOf v Is Guid, v.ToString(), v)).Trim("{"c, "}"c)
    End Function
    ''' <summary>Date literal for a MySQL filter, with its quotes.</summary>
    Public Function c_MySQLDate(d As Date) As String
        Return "'" & d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
    End Function
    ''' <summary>Date literal for an Access filter, with its # delimiters.</summary>
    Public Function c_sqlDate(d As Date) As String
        Return "#" & d.ToString("MM\/dd\/yyyy", CultureInfo.InvariantCulture) & "#"
    End Function
    Public Function c_UriStr(s As String) As String
        Return Uri.EscapeDataString(c_str(s))
    End Function
    ''' <summary>The "no date" value; CmdPars_AddDate stores it as NULL.</summary>
    Public Function getDBNullDate() As Date
        Return Date.MinValue
    End Function
#End Region

#Region "Text"
    ''' <summary>Joins two texts with a line break; an empty part adds none.</summary>
    Public Function str_sNLs(s1 As String, s2 As String, Optional n As Integer = 0) As String
        Return str_sTrenners(s1, vbCrLf, s2)
    End Function
    ''' <summary>Joins two texts with an empty line between.</summary>
    Public Function str_sNLNLs(s1 As String, s2 As String, Optional n As Integer = 0) As String
        Return str_sTrenners(s1, vbCrLf & vbCrLf, s2)
    End Function
    Public Function str_sTrenners(s1 As String, sSep As String, s2 As String) As String
        If Len(s1) = 0 Then Return c_str(s2)
        If Len(s2) = 0 Then Return s1
        Return s1 & sSep & s2
    End Function
    ''' <summary>An address block: the names, street and "PLZ Ort" that are not empty, one a line
    ''' (CR+LF); "" when all are empty.</summary>
    Public Function str_Adresse(sName1 As String, sName2 As String, sName3 As String, sStrasse As String, sPLZ As String, sOrt As String) As String
        Return str_sNLs(str_sNLs(str_sNLs(str_sNLs(sName1, sName2), sName3), sStrasse), str_sTrenners(sPLZ, " ", sOrt))
    End Function
    ''' <summary>Returns the front part of s (at most iLen characters, cut at a blank where one
    ''' lies in it) and leaves the rest in s.</summary>
    Public Function str_VorneTeilen(ByRef s As String, iLen As Integer) As String
        s = Trim(c_str(s))
        If s.Length <= iLen Then
            Dim sAll = s
            s = ""
            Return sAll
        End If
        Dim i As Integer = s.LastIndexOf(" "c, iLen)
        If i <= 0 Then i = iLen
        Dim sVorne As String = s.Substring(0, i).TrimEnd()
        s = s.Substring(i).Trim()
        Return sVorne
    End Function
    Public Function str_Html2Plain(s As String) As String
        s = Regex.Replace(c_str(s), "<\s*(br|/p|/div|/li)\s*/?\s*>", vbCrLf, RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "<[^>]*>", "")
        Return rTrim_Br(Net.WebUtility.HtmlDecode(s))
    End Function
    ''' <summary>Keeps the HTML in rich text mode, else gives plain text.</summary>
    Public Function str_Html2Richtext(s As String, bRichtext As Boolean) As String
        If bRichtext Then Return c_str(s)
        Return str_Html2Plain(s)
    End Function
    ''' <summary>Trailing line breaks (text or &lt;br&gt;) and blanks are trimmed.</summary>
    Public Function rTrim_Br(s As String) As String
        Return Regex.Replace(c_str(s), "(\s|<\s*br\s*/?\s*>)+$", "", RegexOptions.IgnoreCase)
    End Function
    ''' <summary>Plain text as HTML in a div; text that is HTML already stays.</summary>
    Public Function Plaintext_AddDiv(s As String) As String
        If Len(s) = 0 OrElse Regex.IsMatch(s, "<[a-z/][^>]*>", RegexOptions.IgnoreCase) Then Return c_str(s)
        Return "<div>" & Replace(Net.WebUtility.HtmlEncode(s), vbCrLf, "<br>") & "</div>"
    End Function
    ''' <summary>The plain text of a long text held as HTML or RTF.</summary>
    Public Function plaintext(s As String) As String
        If c_str(s).StartsWith("{\rtf") Then
            Using rtb As New RichTextBox
                rtb.Rtf = s
                Return rtb.Text
            End Using
        End If
        Return str_Html2Plain(s)
    End Function
    Public Function GUID_Create() As String
        Return Guid.NewGuid().ToString()
    End Function
    Public Function Format_Date(d As Date) As String
        Return d.ToString("dd.MM.yyyy")
    End Function
    Public Function Format_DateTime(d As Date) As String
        Return d.ToString("dd.MM.yyyy HH:mm:ss")
    End Function
    Public Function ApplicationPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function
    Public Function runden(d As Double, iDigits As Integer) As Double
        Return Math.Round(d, iDigits, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>Centimetres to PDF points (72 a inch).</summary>
    Public Function cm2Pt(cm As Double) As Double
        Return cm * 72 / 2.54
    End Function

    ''' <summary>
    ''' Keyed encryption of the credentials and tokens the program stores: AES with a key made from
    ''' sKey, a new IV each time, Base64 text. "" stays "".
    ''' </summary>
    Public Function str_Verschluesseln(s As String, sKey As String) As String
        If Len(s) = 0 Then Return ""
        Using aes As Aes = MakeAes(sKey)
            aes.GenerateIV()
            Dim data = Encoding.UTF8.GetBytes(s)
            Dim enc = aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)
            Return Convert.ToBase64String(aes.IV.Concat(enc).ToArray())
        End Using
    End Function
    Public Function str_Entschluesseln(s As String, sKey As String) As String
        If Len(s) = 0 Then Return ""
        Using aes As Aes = MakeAes(sKey)
            Dim data = Convert.FromBase64String(s)
            aes.IV = data.Take(16).ToArray()
            Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
        End Using
    End Function
    Private Function MakeAes(sKey As String) As Aes
        Dim aes As Aes = Aes.Create()
        Using sha As SHA256 = SHA256.Create()
            aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(c_str(sKey)))
        End Using
        Return aes
    End Function
#End Region

#Region "XML"
    ''' <summary>The element sRoot of the XML text, Nothing if there is none.</summary>
    Public Function XML_GetRootNode(sXml As String, sRoot As String) As Xml.XmlNode
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(sXml)
        If doc.DocumentElement IsNot Nothing AndAlso doc.DocumentElement.Name = sRoot Then Return doc.DocumentElement
        Return doc.SelectSingleNode("//" & sRoot)
    End Function
    Public Function getChildNode_str(node As Xml.XmlNode, sName As String) As String
        Dim n = node.Item(sName)
        Return If(n Is Nothing, "", n.InnerText)
    End Function
    Public Function getChildNode_dbl(node As Xml.XmlNode, sName As String) As Double
        Return c_dbl(getChildNode_str(node, sName))
    End Function
#End Region

#Region "Prices"
    ''' <summary>Discount in % from list and net price.</summary>
    Public Function r_rabattsatz(dBrutto As Double, dNetto As Double) As Double
        If dBrutto = 0 Then Return 0
        Return runden((dBrutto - dNetto) / dBrutto * 100, 2)
    End Function
    ''' <summary>Purchase price of a packing unit: net price per price unit, plus the extra costs
    ''' in % and as an amount.</summary>
    Public Function r_Netto2EK(dNetto As Double, dPE As Double, dVPE As Double, dZusKostenDM As Double, dZusKostensatz As Double) As Double
        Dim d As Double = r_Brutto2VK(dNetto, dPE, dVPE)
        Return runden(d * (1 + dZusKostensatz / 100) + dZusKostenDM, 4)
    End Function
    ''' <summary>Price of a packing unit from the price per price unit.</summary>
    Public Function r_Brutto2VK(dBrutto As Double, dPE As Double, dVPE As Double) As Double
        Return runden(r_div(dBrutto * If(dVPE = 0, 1, dVPE), If(dPE = 0, 1, dPE)), 4)
    End Function
    ''' <summary>Markup in % from EK and VK.</summary>
    Public Function r_Zuschlsatz(dEK As Double, dVK As Double, n As Integer) As Double
        If dEK = 0 Then Return 0
        Return runden((dVK - dEK) / dEK * 100, 2)
    End Function
    ''' <summary>dBase plus dPercent %.</summary>
    Public Function r_VK(dBase As Double, dPercent As Double) As Double
        Return runden(dBase * (1 + dPercent / 100), 4)
    End Function
    Public Function r_div(d1 As Double, d2 As Double) As Double
        If d2 = 0 Then Return 0
        Return d1 / d2
    End Function
#End Region

#Region "Files"
    Public Function File_isExist(sFile As String) As Boolean
        Return Len(sFile) > 0 AndAlso File.Exists(sFile)
    End Function
    ''' <summary>Never throws; the caller checks File_isExist afterwards.</summary>
    Public Function File_Delete(sFile As String) As Boolean
        Try
            If File_isExist(sFile) Then File.Delete(sFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function File_Copy(sSrc As String, sDst As String) As Boolean
        Try
            File.Copy(sSrc, sDst, True)
            Return True
        Catch ex As Exception
            msgError(ex, sSrc & " -> " & sDst)
            Return False
        End Try
    End Function
    ''' <summary>The extension without the dot, "" if none; also for URLs.</summary>
    Public Function File_GetExt(sFile As String) As String
        Dim s As String = File_GetFileName(Split(c_str(sFile), "?")(0))
        Dim i As Integer = s.LastIndexOf("."c)
        Return If(i < 0, "", s.Substring(i + 1))
    End Function
    Public Function File_GetFileName(sFile As String) As String
        Dim s As String = c_str(sFile)
        Return s.Substring(s.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function
    Public Function File_GetName(sFile As String) As String
        Dim s As String = File_GetFileName(sFile)
        Dim i As Integer = s.LastIndexOf("."c)
        Return If(i < 0, s, s.Substring(0, i))
    End Function
    ''' <summary>The folder part with its trailing separator.</summary>
    Public Function File_GetPath(sFile As String) As String
        Dim s As String = c_str(sFile)
        Return s.Substring(0, s.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function
    Public Function File_ReadAllText(sFile As String) As String
        Return File.ReadAllText(sFile)
    End Function
    ''' <summary>bAppend False replaces the file.</summary>
    Public Function File_WriteAllText(sFile As String, sText As String, bAppend As Boolean) As Boolean
        Try
            My.Computer.FileSystem.WriteAllText(sFile, sText, bAppend)
            Return True
        Catch ex As Exception
            msgError(ex, sFile)
            Return False
        End Try
    End Function
    Public Function File_Write(sFile As String, data As Byte()) As Boolean
        Try
            File.WriteAllBytes(sFile, data)
            Return True
        Catch ex As Exception
            msgError(ex, sFile)
            Return False
        End Try
    End Function
    Public Function File_getSize(sFile As String) As Long
        If Not File_isExist(sFile) Then Return 0
        Return New FileInfo(sFile).Length
    End Function
    Public Function File_getSize_KB(sFile As String) As Double
        Return File_getSize(sFile) / 1024
    End Function
    Public Function Path_Create(sPath As String) As String
        Try
            Directory.CreateDirectory(sPath)
        Catch ex As Exception
            msgError(ex, sPath)
        End Try
        Return sPath
    End Function
    Public Function Path_isExist(sPath As String) As Boolean
        Return Len(sPath) > 0 AndAlso Directory.Exists(sPath)
    End Function
    Public Sub Path_AllFilesDelete(sPath As String)
        For Each f In Directory.GetFiles(sPath)
            File_Delete(f)
        Next
    End Sub
    ''' <summary>A new zip sFileZip (an old one is replaced) holding the file sFile under its name.
    ''' False on error (reported).</summary>
    Public Function zipCreate(sFileZip As String, sFile As String) As Boolean
        Try
            File_Delete(sFileZip)
            Using zip As Compression.ZipArchive = Compression.ZipFile.Open(sFileZip, Compression.ZipArchiveMode.Create)
                Compression.ZipFileExtensions.CreateEntryFromFile(zip, sFile, File_GetFileName(sFile))
            End Using
            Return True
        Catch ex As Exception
            msgError(ex, sFileZip)
            Return False
        End Try
    End Function
#End Region
End Module
