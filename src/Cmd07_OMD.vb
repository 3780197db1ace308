' Fetches article master data from a supplier's OMD web service and stores it in the article OMD
' tables, the picture and document tables and the article record. The constructor reads the
' supplier row, decrypts its credentials and loads price options. The shared entry points then
' create an instance, call getToken to fill mToken, and run one request per article through
' getData. The JSON answer becomes XML that SaveToArtikelOMD splits into per-section helpers, and
' Copy_OMD2Artikel derives article prices from the stored row. Option Compare Text makes every
' "=", Like and Select Case on strings in this file case-insensitive, including XML node names and
' the "pdf" checks.
Option Compare Text

Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp
Imports System.Xml

Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Public Class Cmd07_OMD
    ''' <summary>
    ''' Values for mOptVK. They choose how Copy_OMD2Artikel recalculates the selling price VK2 of an
    ''' existing article when new purchase prices arrive: keep the markup, keep VK2, or derive VK2
    ''' from the gross price.
    ''' </summary>
    Const OPTVK_AUFSCHLAG_BLEIBT = 0
    Const OPTVK_VK_BLEIBT = 1
    Const OPTVK_VK_AN_BRUTTO_ANPASSEN = 2

    'def GrantTypes
    Public mGrant_type = ""
    ''' <summary>
    ''' Filled by Init. Without a supplier group, client id and secret come from the supplier's user
    ''' and password fields. With a group, they come from separately stored, encrypted client
    ''' fields.
    ''' </summary>
    Public mClient_id = ""
    Public mClient_secret = ""

    ''' <summary>
    ''' Supplier customer number, unless the group sets OMD_NoCustomerId. When empty, getData and
    ''' File_Download1 send no customerId parameter. getTokenU may append it to the user name.
    ''' </summary>
    Public mConsumerID As String = ""
    Public mUsername As String = ""
    Public mPassword As String = ""
    ''' <summary>
    ''' Passed to Tab_Artikel.IDX_Refresh when Copy_OMD2Artikel rebuilds the article's search index.
    ''' </summary>
    Public mArtikelVolltextMitBemerkungenIntern As Boolean = False
    ''' <summary>
    ''' When True, description HTML is turned into rich text and kept as markup. When False, it is
    ''' reduced to plain text (SaveToArtikelOMD_Des, c_langtext, Copy_OMD2Artikel).
    ''' </summary>
    Public mHTMLRichtext As Boolean = False

    ''' <summary>
    ''' Result of Init. Callers must check it before using any other member, because mLF, mLFGrp and
    ''' mTAB_MEList may still be Nothing when it is False.
    ''' </summary>
    Public mInitOK As Boolean = False
    Public mLF As Tab_LF
    Public mLFGrp As Tab_LF_OMDGrp
    ''' <summary>
    ''' Default only; Init replaces it with the supplier option "DNOptStdrdVK" whenever the supplier
    ''' row exists.
    ''' </summary>
    Public mOptVK As Integer = OPTVK_VK_AN_BRUTTO_ANPASSEN
    ''' <summary>
    ''' Supplier unit mapping that Get_ME consults before its built-in code table. It is created at
    ''' the end of Init.
    ''' </summary>
    Public mTAB_MEList As Tab_ff_MEList

    ''' <summary>
    ''' Bearer token for the OMD calls. getToken sets it, and getData and File_Download1 send it. An
    ''' empty value is how every caller detects a failed login.
    ''' </summary>
    Public Property mToken As String = ""

    ''' <summary>
    ''' Key for str_Entschluesseln and str_Verschluesseln, used on the stored OMD passwords, client
    ''' id and client secret.
    ''' </summary>
    Const KriptKey = "<KRIPT_KEY>"

    ''' <summary>
    ''' Init catches every exception itself, so construction never throws; any failure shows only as
    ''' mInitOK = False.
    ''' </summary>
    Public Sub New(ByVal sLFNr As String)
        mInitOK = Init(sLFNr)
    End Sub

    ''' <summary>
    ''' Returns True only when the supplier number resolves to a Tab_LF row with OMD_Support set.
    ''' The option and standard-value reads below run for any found supplier, even one without OMD
    ''' support. An exception leaves the return value as it stood, which is False if it happened
    ''' before the credentials were complete.
    ''' </summary>
    Private Function Init(ByVal sLFNr As String) As Boolean
        Const cFktName As String = "Init"
        Try
            mLF = New Tab_LF(c_int(sLFNr))
            If mLF.NoMatch = False Then
                If mLF.OMD_Support = True Then
                    mLFGrp = New Tab_LF_OMDGrp(mLF.OMD_LFGrp)
                    mGrant_type = mLF.OMD_Grant_type
                    ' An empty grant type falls back to "client_credentials", which getTokenU
                    ' sends as grant_type.
                    If c_len(mGrant_type) = 0 Then mGrant_type = "client_credentials"

                    ' Without a supplier group, the supplier's user and password act as client id
                    ' and secret (a client-credentials login). With a group, user and password are
                    ' sent as username and password, and the client id and secret come from their
                    ' own encrypted fields. Everything except the user name is stored encrypted.
                    Select Case mLF.OMD_LFGrp
                        Case ""
                            mClient_id = mLF.OMD_Benutzer
                            mClient_secret = str_Entschluesseln(mLF.OMD_Passwort, KriptKey)
                        Case Else
                            mUsername = mLF.OMD_Benutzer
                            mPassword = str_Entschluesseln(mLF.OMD_Passwort, KriptKey)
                            mClient_id = str_Entschluesseln(mLF.OMD_Client_ID, KriptKey)
                            mClient_secret = str_Entschluesseln(mLF.OMD_Client_Secret, KriptKey)
                    End Select
                    ' mConsumerID stays empty when the group suppresses the customer id, which
                    ' drops the customerId parameter from later requests.
                    If mLFGrp.OMD_NoCustomerId = False Then mConsumerID = c_str(mLF.KundenNr)

                    Init = True
                End If

                ' Per-supplier option with OPTVK_VK_AN_BRUTTO_ANPASSEN as the fallback value.
                mOptVK = Tab_lfdnoptionen.Get_Opt(c_int(sLFNr), "DNOptStdrdVK", OPTVK_VK_AN_BRUTTO_ANPASSEN)
                mArtikelVolltextMitBemerkungenIntern = c_bool(Tab_Stdrdwerte.getWert("ArtikelVolltextMitBemerkungenIntern"))

                mHTMLRichtext = c_bool(Tab_Stdrdwerte.getWert("HTMLRichtext"))
                ' Created last; Get_ME calls mTAB_MEList.GetME and depends on this object
                ' existing.
                mTAB_MEList = New Tab_ff_MEList("", "")

            End If

        Catch ex As Exception

        End Try
    End Function
    '************************************************************************************
    'GetByArtikelNr
    '************************************************************************************
    Public Shared Function OMD_GetByArtikelNr(sLFNr As String, ByVal sIdentNr As String, ByVal sArtikelNr As String _
                                             , ByVal sDatapackage As String, ByVal bPicDownload As Boolean, ByVal bSetDefaultPic As Boolean) As ixneLiaResult
        ' Imports one or more articles. sIdentNr and sArtikelNr are parallel ";"-separated lists
        ' paired by position. For example, "A1;A2" with "X1;X2" fetches supplier article X1 into
        ' A1 and X2 into A2. sArtikelNr needs at least as many entries as sIdentNr; a shorter list
        ' makes aArtNr(n) throw, and the Catch below ends the loop with that message. One token is
        ' fetched and reused for every article.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "OMD_GetByArtikelNr"
        Try
            Dim oOmd As New Cmd07_OMD(sLFNr)
            If oOmd.mInitOK = True Then
                DebugInfo_add("omdTest " & Date.Now.ToString)

                ' ret starts as the token result. If no token came back, its ErrorMsg explains why
                ' and the loop is skipped.
                ret = oOmd.getToken(sLFNr)
                If Len(oOmd.mToken) <> 0 Then
                    Dim aIdentNr() = Split(sIdentNr, ";", , CompareMethod.Text)
                    Dim aArtNr() = Split(sArtikelNr, ";", , CompareMethod.Text)
                    Dim uFrom = aIdentNr.Length()
                    ' The overall result is marked OK before the loop. Per-article failures do not
                    ' clear it; they are gathered in par1, and par0 is set to "Msg" so the caller
                    ' can show them.
                    ret.isOK = True
                    For n = 0 To uFrom - 1
                        Dim retSub As New ixneLiaResult
                        ' The maximum is uFrom + 1, so the bar stays short of full until the final
                        ' "Ende" call. For 3 articles, the steps show 1/4, 2/4 and 3/4.
                        ProBar1_set("Artikel " & aIdentNr(n) & " wird abgerufen ...", n + 1, uFrom + 1)
                        retSub = oOmd.GetByArtikelNr(sLFNr, aIdentNr(n), aArtNr(n), sDatapackage, bPicDownload)
                        If retSub.isOK = False Then
                            ret.par0 = "Msg"
                            ret.par1 = str_sNLs(ret.par1, retSub.ErrorMsg)
                        End If
                        ' Runs whether or not the fetch for this article succeeded.
                        If bSetDefaultPic = True Then
                            Call Tab_Artikel.SetDefaultPic(aIdentNr(n))
                        End If
                    Next
                    Call ProBar1_set("Ende", 1, 1)
                    Call ProBar2_set("", 1, 1, False)
                End If
            End If

        Catch ex As Exception
            ret.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function

    Public Function GetByArtikelNr(sLfNr As String, sIdentNr As String, ByVal sArtikelNr As String _
                                             , ByVal sDatapackage As String, ByVal bPicDownload As Boolean) As ixneLiaResult
        ' Fetches the requested data packages for one supplier article and stores them for the
        ' article sIdentNr. It first makes sure a Tab_ArtikelOMD row exists, inserting a stub with
        ' identifiers if needed, so that picture and document rows saved later have an owner. A
        ' 404 answer marks the article as not found. Any error message is prefixed with the
        ' article number.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "GetByArtikelNr"
        Try
            Dim sRetJson As String = ""
            Dim sFilePrefix As String = cEinst.PathTemp & "OMD_" & sArtikelNr & ".xml"

            Dim omd As New Tab_ArtikelOMD(sIdentNr)
            If omd.NoMatch Then
                omd.IdentNr = sIdentNr
                omd.LfKennz = mLF.Kennzeichen
                omd.supplierPid = sArtikelNr
                omd.Insert()
                ' The stub is now in the table. Clearing NoMatch makes SaveToArtikelOMD update
                ' this row instead of inserting it a second time.
                omd.NoMatch = False

                ' "pricesNomatchAll" is a pseudo package. A new OMD row gets every package, while
                ' an existing row (below) only refreshes basic, prices and descriptions.
                If sDatapackage = "pricesNomatchAll" Then
                    sDatapackage = "basic,additional,prices,descriptions,logistics,sparepartlists,pictures,documents"
                End If

            Else
                omd.IdentNr = sIdentNr
                If sDatapackage = "pricesNomatchAll" Then
                    sDatapackage = "basic,prices,descriptions"
                End If
            End If
            ' The API expects "|" between packages, so "basic,prices" is sent as "basic|prices".
            sDatapackage = Replace(sDatapackage, ",", "|")

            ret = getData(sArtikelNr, sDatapackage, mConsumerID, sRetJson)

            If ret.isOK = True Then
                ' Newtonsoft wraps the JSON in a root element "openMasterData". Each top-level key
                ' becomes a child element, and each JSON array becomes repeated elements of the
                ' same name, which is why pictures and documents arrive as several sibling nodes.
                Dim xmlRet As String = JsonConvert.DeserializeXNode(sRetJson, "openMasterData").ToString
                ' From here the name points to the .json file used for the debug dump and for the
                ' size check below.
                sFilePrefix = Replace(sFilePrefix, ".xml", ".json")
                If cEinst.DebugModus = True Then
                    File_WriteAllText(sFilePrefix, sRetJson, True)
                End If
                ' Passes ret in, so the getData result object is reused and its isOK is recomputed
                ' from the nodes found.
                ret = SaveToArtikelOMD(sLfNr, sIdentNr, xmlRet, omd, bPicDownload, ret)
                ' This file is only written in debug mode or left over from an earlier run.
                ' Otherwise, or when saving reported an error, the result of SaveToArtikelOMD stands.
                If File_getSize(sFilePrefix) > 10 And Len(ret.ErrorMsg) = 0 Then
                    ret.isOK = True
                End If

            End If
            ' getData starts its error text with the numeric HTTP status, so a text starting with
            ' "404" means the service does not know this article.
            If ret.ErrorMsg Like "404*" Then
                Call GetByArtikelNr_Err404(sIdentNr)
            End If

            If Len(ret.ErrorMsg) Then
                ret.ErrorMsg = "Artikel: " & sArtikelNr & " " & ret.ErrorMsg
            End If

        Catch ex As Exception
            ret.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Marks an article the service reported as unknown. The OMD row's short description gets a
    ''' "not found" text with the current time. The article is taken off the till (KzKasse) and
    ''' tagged with the matchcode "OMD not found", which Copy_OMD2Artikel later replaces with
    ''' "OMD-Import" after a successful fetch.
    ''' </summary>
    Public Function GetByArtikelNr_Err404(sIdentNr As String) As ixneLiaResult
        Dim ret As New ixneLiaResult
        Const cFktName As String = "GetByArtikelNr_Err404"
        Try
            Dim omd As New Tab_ArtikelOMD(sIdentNr)
            If omd.NoMatch = False Then
                omd.bas_productShortDescr = "Artikel nicht gefunden " & Now.ToString()
                omd.Update()
            End If
            Dim art As New Tab_Artikel(sIdentNr)
            If art.NoMatch = False Then
                art.KzKasse = False
                art.Matchcode = "OMD not found"

                art.Update()
            End If

        Catch ex As Exception
            ret.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function

    '************************************************************************************
    'omd_GetPicture
    '************************************************************************************
    Public Shared Function OMD_GetPicture(sLFNr As String, ByVal sPicGUID As String) As ixneLiaResult
        ' Downloads one picture known by its GUID and imports it. It creates its own instance and
        ' token, downloads to the temp folder under GUID.extension, imports the file into
        ' Tab_Bilder, stores the image id on the picture row and links the image to the article.
        ' The temp file is removed afterwards unless debug mode is on. ret.isOK is True only when
        ' the file was present and imported.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "OMD_GetPicture"
        Try
            Dim oOmd As New Cmd07_OMD(sLFNr)
            If oOmd.mInitOK = True Then
                Dim bToken As Boolean = False
                DebugInfo_add("OMD_GetPicture " & Date.Now.ToString)

                ret = oOmd.getToken(sLFNr)
                If Len(oOmd.mToken) <> 0 Then bToken = True

                If bToken = True Then
                    Dim omdPic As New Tab_ArtikelOMDPictures(sPicGUID)
                    If omdPic.NoMatch = False Then
                        Dim sFn = cEinst.PathTemp & omdPic.GUID & "." & omdPic.DateiEndung
                        ' The group setting chooses the download method. File_Download2 fetches
                        ' the URL without headers. File_Download1 sends the bearer token and
                        ' customer id.
                        If oOmd.mLFGrp.OMD_BildDownload2 = True Then
                            ret = oOmd.File_Download2(omdPic.url, sFn)
                        Else
                            ret = oOmd.File_Download1(omdPic.url, sFn)
                        End If

                        ' The check is on the file rather than on the download result, so import
                        ' runs whenever a file with that name is present.
                        If File_isExist(sFn) = True Then
                            omdPic.BildID = Tab_Bilder.Import(sFn, omdPic.GUID, omdPic.IdentNr _
                                                                        , omdPic.description, "Import OMD", 128)
                            omdPic.Update()
                            Dim artBild As New Tab_ArtikelBilder

                            ' Looks for an existing article–image link. Single quotes in IdentNr
                            ' are doubled to keep the hand-built filter valid; BildID is numeric
                            ' and inserted as is.
                            artBild.ReadByFilter("BildID = " & omdPic.BildID & " and IdentNr = '" & Replace(omdPic.IdentNr, "'", "''") & "'", "")
                            ' The link is inserted only when missing, so repeated imports of the
                            ' same picture do not create duplicate links.
                            If artBild.NoMatch = True Then
                                artBild.BildID = omdPic.BildID
                                artBild.IdentNr = omdPic.IdentNr
                                artBild.Insert()
                            Else

                            End If

                            ret.isOK = True
                        End If
                        If cEinst.DebugModus = False Then
                            File_Delete(sFn)
                        End If

                    End If

                End If

            End If
        Catch ex As Exception
            ret.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function

    '************************************************************************************
    'omd_GetDocument
    '************************************************************************************
    Public Shared Function OMD_GetDocument(sLFNr As String, ByVal sGUID As String) As ixneLiaResult
        ' Downloads one document known by its GUID and imports it as an article document through
        ' Tab_DokumentDateien. The flow matches OMD_GetPicture: own instance, token,
        ' group-dependent download method. Unlike OMD_GetPicture, the temp file is not deleted
        ' here. ret.isOK is True only after a non-empty file was imported.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "OMD_GetDocument"
        Try
            Dim bToken As Boolean = False
            Dim oOmd As New Cmd07_OMD(sLFNr)
            If oOmd.mInitOK = True Then
                DebugInfo_add("OMD_GetDocument " & Date.Now.ToString)

                ret = oOmd.getToken(sLFNr)
                If Len(oOmd.mToken) <> 0 Then bToken = True

                If bToken = True Then
                    Dim Dok As New Tab_ArtikelOMDDocuments(sGUID)
                    If Dok.NoMatch = False Then
                        Dim sFn = cEinst.PathTemp & Dok.GUID & "." & Dok.DateiEndung
                        ' This assignment replaces the previous one, so the temp file always ends
                        ' in ".pdf" whatever DateiEndung holds.
                        sFn = cEinst.PathTemp & Dok.GUID & ".pdf"
                        If oOmd.mLFGrp.OMD_BildDownload2 = True Then
                            ret = oOmd.File_Download2(Dok.url, sFn)
                        Else
                            ret = oOmd.File_Download1(Dok.url, sFn)
                        End If

                        If File_isExist(sFn) = True Then
                            ' Import only happens when File_getSize_KB reports more than 0, so an
                            ' empty download creates no document.
                            If File_getSize_KB(sFn) > 0 Then
                                Dim sDescr As String = Dok.description
                                ' Falls back to the type description when the service sent no
                                ' description text.
                                If Len(sDescr) = 0 Then
                                    sDescr = Dok.TypeBeschreibung
                                End If
                                Dok.DateiNr = Tab_DokumentDateien.ImportArtikelDoc(sFn, sDescr, Dok.IdentNr, "Import OMD", "")
                                Dok.Update()
                                ret.isOK = True
                            End If
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            ret.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Walks every child of the "openMasterData" root. Identifier nodes are copied straight onto
    ''' artOMD. Each section node has its inner XML stored raw, wrapped in its own tag, in the
    ''' matching column with a fetch time, and is then parsed into typed fields by a section helper.
    ''' res.isOK is reset and becomes True only if at least one known node was found; a section
    ''' counts only if it is non-empty. The row is then saved and copied into the article.
    ''' </summary>
    Private Function SaveToArtikelOMD(sLfNr As String, sIdentNr As String, ByVal xml As String, ByVal artOMD As Tab_ArtikelOMD, ByVal bPicDownload As Boolean, res As ixneLiaResult) As ixneLiaResult

        Const cFktName As String = "SaveToDB"
        Try
            res.isOK = False

            ' A missing root returns res with isOK False and leaves the database untouched.
            Dim nodeRoot = XML_GetRootNode(xml, "openMasterData")
            If IsNothing(nodeRoot) = True Then
                Return res
            End If

            ' Scratch row used only to collect raw XML across repeated nodes of the same name. Two
            ' "pictures" nodes give CRLF <pictures> … </pictures> CRLF <pictures> … </pictures>,
            ' and after each node artOMD receives the whole accumulated text.
            Dim omd As New Tab_ArtikelOMD

            Dim bCleanup As Boolean = True
            Dim bDeleteDoc As Boolean = True

            Dim uFrom = nodeRoot.ChildNodes.Count()
            Dim n = 0

            For Each nodeBas As Xml.XmlNode In nodeRoot.ChildNodes
                n += 1
                ' Second progress bar, advanced once per top-level node.
                Call ProBar2_set("Verarbeiten ... " & nodeBas.Name, n, uFrom, False)

                Dim sSaveInnerV As String
                Select Case nodeBas.Name

                    ' Node names are matched case-insensitively because of Option Compare Text.
                    ' Nodes not listed here are ignored.
                    Case "gtin"
                        artOMD.gtin = nodeBas.InnerText
                        res.isOK = True
                    Case "manufacturerId"
                        artOMD.manufacturerId = nodeBas.InnerText
                        res.isOK = True
                    Case "manufacturerIdType"
                        artOMD.manufacturerIdType = nodeBas.InnerText
                        res.isOK = True
                    Case "manufacturerPid"
                        artOMD.manufacturerPid = nodeBas.InnerText
                        res.isOK = True
                    Case "supplierPid"
                        artOMD.supplierPid = nodeBas.InnerText
                        res.isOK = True

                    Case "basic"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.basic = omd.basic & vbCrLf & "<basic>" & vbCrLf & sSaveInnerV & vbCrLf & "</basic>"
                            artOMD.basic = omd.basic
                            artOMD.GetTime_basic = Date.Now
                            ' The helpers' results are not checked; their errors are only written
                            ' to the debug log.
                            Call SaveToArtikelOMD_Basic(artOMD, nodeBas)
                            res.isOK = True
                        End If
                    Case "additional"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.additional = omd.additional & vbCrLf & "<additional>" & vbCrLf & sSaveInnerV & vbCrLf & "</additional>"
                            artOMD.additional = omd.additional
                            artOMD.GetTime_additional = Date.Now
                            Call SaveToArtikelOMD_Add(artOMD, nodeBas)
                            res.isOK = True
                        End If
                    Case "prices"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.prices = omd.prices & vbCrLf & "<prices>" & vbCrLf & sSaveInnerV & vbCrLf & "</prices>"
                            artOMD.prices = omd.prices
                            artOMD.GetTime_prices = Date.Now
                            Call SaveToArtikelOMD_Prices(artOMD, nodeBas)
                            res.isOK = True
                        End If
                    Case "descriptions"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.descriptions = omd.descriptions & vbCrLf & "<descriptions>" & vbCrLf & sSaveInnerV & vbCrLf & "</descriptions>"
                            artOMD.descriptions = omd.descriptions
                            artOMD.GetTime_descriptions = Date.Now
                            Call SaveToArtikelOMD_Des(artOMD, nodeBas)
                            res.isOK = True
                        End If
                    Case "logistics"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.logistics = omd.logistics & vbCrLf & "<logistics>" & vbCrLf & sSaveInnerV & vbCrLf & "</logistics>"
                            artOMD.logistics = omd.logistics
                            artOMD.GetTime_logistics = Date.Now
                            Call SaveToArtikelOMD_Logistics(artOMD, nodeBas)
                            res.isOK = True
                        End If
                    Case "sparepartlists"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.sparepartlists = omd.sparepartlists & vbCrLf & "<sparepartlists>" & vbCrLf & sSaveInnerV & vbCrLf & "</sparepartlists>"
                            artOMD.sparepartlists = omd.sparepartlists
                            artOMD.GetTime_sparepartlists = Date.Now
                            ' Spare part lists are stored as raw XML only; no helper parses them.
                            res.isOK = True
                        End If
                    Case "pictures"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            omd.pictures = omd.pictures & vbCrLf & "<pictures>" & vbCrLf & sSaveInnerV & vbCrLf & "</pictures>"
                            artOMD.pictures = omd.pictures
                            artOMD.GetTime_pictures = Date.Now
                            ' Deletion happens at the first pictures node only when the response
                            ' also has a documents node. PDF pictures are written into the
                            ' documents table, so deleting here, before they are saved, keeps the
                            ' later documents branch from wiping them.
                            If bDeleteDoc = True AndAlso Not IsNothing(nodeRoot.Item("documents")) Then
                                bDeleteDoc = False
                                Dim tabDokPic As New Tab_ArtikelOMDDocuments
                                Call tabDokPic.deleteByIdentNr(artOMD.IdentNr)
                            End If
                            ' Called once per pictures node; each node describes one picture.
                            Call SaveToArtikelOMD_Pictures(artOMD, nodeBas, bPicDownload, sLfNr)
                            res.isOK = True
                        End If

                    Case "documents"
                        sSaveInnerV = nodeBas.InnerXml
                        If Len(sSaveInnerV) Then
                            ' Existing documents for the article are deleted once, before the
                            ' first pictures or documents node of a response that has documents,
                            ' so the list matches this response. Pictures are not deleted; they
                            ' are matched by URL.
                            If bDeleteDoc = True Then
                                bDeleteDoc = False
                                Dim tabDok As New Tab_ArtikelOMDDocuments
                                Call tabDok.deleteByIdentNr(artOMD.IdentNr)
                            End If
                            omd.documents = omd.documents & vbCrLf & "<documents>" & vbCrLf & sSaveInnerV & vbCrLf & "</documents>"
                            artOMD.documents = omd.documents
                            artOMD.GetTime_documents = Date.Now
                            Call SaveToArtikelOMD_Documents(artOMD, nodeBas)
                            res.isOK = True
                        End If

                End Select

            Next

            ' Insert only when the caller passed a row that was not found. GetByArtikelNr always
            ' passes an existing or freshly inserted row, so from there this is an update.
            If artOMD.NoMatch = True Then
                artOMD.LfKennz = mLF.Kennzeichen
                artOMD.Insert()
            Else
                artOMD.Update()
            End If

            ' Copy_OMD2Artikel reloads the OMD row by IdentNr from the database, so it must run
            ' after the row is saved above.
            Call Copy_OMD2Artikel(sIdentNr)


        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res

    End Function
    Private Function SaveToArtikelOMD_Add(ByVal artOMD As Tab_ArtikelOMD _
                                                   , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Reads the order constraints from an "additional" node: the minimum order quantity as a
        ' number and its unit as text. Other children are ignored. Copy_OMD2Artikel reads
        ' add_minOrderQuantity.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Add"
        Try
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "minOrderQuantity"
                        artOMD.add_minOrderQuantity = c_dbl(nodeD.InnerText)
                    Case "minOrderUnit"
                        artOMD.add_minOrderUnit = nodeD.InnerText
                End Select
            Next

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Basic(ByVal artOMD As Tab_ArtikelOMD _
                                                           , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Reads the "basic" node. The product type is stored as the code followed by a space and
        ' ProductTypeBeschreibung, which is read after the code has been set. The short
        ' description is cut to its first 255 characters; a 300-character text keeps only 255.
        ' priceOnDemand goes through c_bool.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Basic"
        Try
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "productType"
                        artOMD.bas_productType = nodeD.InnerText
                        ' Appends to the code just assigned, so a code "X" with description "Y" is
                        ' stored as "X Y".
                        artOMD.bas_productType += " " & artOMD.ProductTypeBeschreibung
                    Case "startOfValidity"
                        artOMD.bas_startOfValidity = nodeD.InnerText
                    Case "productShortDescr"
                        artOMD.bas_productShortDescr = c_left(nodeD.InnerText, 255)
                    Case "priceOnDemand"
                        artOMD.bas_priceOnDemand = c_bool(nodeD.InnerText)
                End Select
            Next

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Prices(ByVal artOMD As Tab_ArtikelOMD _
                                                  , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Reads the three price kinds from a "prices" node. Each has a value, a basis (the
        ' quantity the price refers to) and a quantity unit. Copy_OMD2Artikel uses the basis as
        ' the price unit PE and the unit as the article unit.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Prices"
        Try
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "listPrice"
                        artOMD.pri_listPrice = getChildNode_dbl(nodeD, "value")
                        artOMD.pri_listPrice_basis = getChildNode_dbl(nodeD, "basis")
                        artOMD.pri_listPrice_ME = getChildNode_str(nodeD, "quantityUnit")

                    Case "rrp"
                        artOMD.pri_rrp = getChildNode_dbl(nodeD, "value")
                        artOMD.pri_rrp_basis = getChildNode_dbl(nodeD, "basis")
                        artOMD.pri_rrp_ME = getChildNode_str(nodeD, "quantityUnit")

                    Case "netPrice"
                        artOMD.pri_netPrice = getChildNode_dbl(nodeD, "value")
                        artOMD.pri_netPrice_basis = getChildNode_dbl(nodeD, "basis")
                        artOMD.pri_netPrice_ME = getChildNode_str(nodeD, "quantityUnit")
                End Select
            Next

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Des(ByVal artOMD As Tab_ArtikelOMD _
                                                     , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Reads the "descriptions" node. The product description is converted by str_Html2Richtext
        ' according to mHTMLRichtext. The marketing text has trailing breaks trimmed and is
        ' reduced to plain text unless rich text is on. If no short description exists yet, it is
        ' built from the two short texts.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Des"
        Try
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "shorttext1"
                        artOMD.des_shorttext1 = nodeD.InnerText
                    Case "shorttext2"
                        artOMD.des_shorttext2 = nodeD.InnerText
                    Case "productDescr"
                        Dim s = str_Html2Richtext(nodeD.InnerText, mHTMLRichtext)
                        artOMD.des_productDescr = s
                    Case "marketingText"
                        Dim s = nodeD.InnerText
                        s = rTrim_Br(s)

                        If mHTMLRichtext = False Then

                            s = str_Html2Plain(s)
                        End If

                        artOMD.des_marketingText = s
                End Select
            Next

            ' This fallback only sees a short description from a basic node processed earlier. A
            ' basic node that follows later overwrites the value filled here.
            If artOMD.bas_productShortDescr = "" Then
                artOMD.bas_productShortDescr = str_sNLs(artOMD.des_shorttext1, artOMD.des_shorttext2)
            End If

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function
    Private Function SaveToArtikelOMD_Logistics(ByVal artOMD As Tab_ArtikelOMD _
                                                           , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Replaces the packaging units of the article. The first "packagingUnits" child deletes
        ' all existing units for the article, and each such child then adds one unit. A logistics
        ' node without packagingUnits leaves the old units untouched.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Logistics"
        Try
            Dim bDelete As Boolean = True
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "packagingUnits"
                        If bDelete = True Then
                            bDelete = False
                            Dim p As New Tab_ArtikelOMDPackagingUnit
                            Call p.deleteByIdentNr(artOMD.IdentNr)
                        End If
                        Call SaveToArtikelOMD_Logistics_Units(artOMD, nodeD)

                End Select
            Next

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Logistics_Units(ByVal artOMD As Tab_ArtikelOMD _
                                                           , nodeUnits As Xml.XmlNode) As ixneLiaResult

        ' Builds one packaging unit from a packagingUnits node. The type is stored as code plus
        ' space plus packagingTypeBeschreibung. The unit is inserted with a new GUID only when its
        ' quantity is not zero, so a unit without a quantity is dropped.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Logistics_Units"
        Try

            Dim lu As New Tab_ArtikelOMDPackagingUnit
            lu.IdentNr = artOMD.IdentNr
            For Each nodeD As Xml.XmlNode In nodeUnits.ChildNodes
                Select Case nodeD.Name
                    Case "packagingType"
                        lu.packagingType = nodeD.InnerText
                        lu.packagingType += " " & lu.packagingTypeBeschreibung
                    Case "quantity"
                        lu.quantity = c_dbl(nodeD.InnerText)
                End Select
            Next

            If lu.quantity <> 0 Then
                lu.GUID = GUID_Create()
                lu.IdentNr = artOMD.IdentNr
                lu.Insert()
            End If

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Pictures(ByVal artOMD As Tab_ArtikelOMD _
                                                           , nodeBas As Xml.XmlNode _
                                                           , ByVal bPicDownload As Boolean _
                                                           , ByVal sLFNr As String) As ixneLiaResult

        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Pictures"
        Try
            ' Collects the fields of one picture from a pictures node, in whatever order the
            ' children arrive.
            Dim OmdPic As New Tab_ArtikelOMDPictures
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "url"
                        OmdPic.url = nodeD.InnerText
                    Case "urlThumbnail"
                        OmdPic.urlThumbnail = nodeD.InnerText
                    Case "type"
                        OmdPic.type = nodeD.InnerText
                    Case "use"
                        OmdPic.use = nodeD.InnerText
                    Case "substituteId"
                        OmdPic.substituteId = c_bool(nodeD.InnerText)
                    Case "description"
                        OmdPic.description = nodeD.InnerText
                    Case "sortOrder"
                        OmdPic.sortOrder = c_int(nodeD.InnerText)
                    Case "size"
                        OmdPic.size = c_int(nodeD.InnerText)
                    Case "filename"
                        OmdPic.filename = nodeD.InnerText
                End Select
            Next

            ' A URL whose extension is pdf is stored as a document through
            ' SaveToArtikelOMD_Pictures_PDF and is never downloaded as a picture.
            OmdPic.DateiEndung = File_GetExt(OmdPic.url)
            If OmdPic.DateiEndung.ToLower = "pdf" Then
                Call SaveToArtikelOMD_Pictures_PDF(artOMD, OmdPic)
            Else
                ' Existing pictures are matched by article and URL. A URL seen before updates that
                ' row instead of creating a new GUID.
                Dim Pic As New Tab_ArtikelOMDPictures(artOMD.IdentNr, OmdPic.url)
                Dim bSaveDoc As Boolean = False
                If Pic.NoMatch = True Then
                    Pic = OmdPic
                    Pic.GUID = GUID_Create()
                    Pic.IdentNr = artOMD.IdentNr
                    Pic.OMDTime = Date.Now
                    ' The extension comes from the file name first and the URL second. A URL
                    ' without ".pdf" but a filename ending in ".pdf" therefore still makes the
                    ' record a document instead of a picture.
                    Pic.DateiEndung = File_GetExt(Pic.filename)
                    If Pic.DateiEndung = "" Then
                        Pic.DateiEndung = File_GetExt(Pic.url)
                    End If
                    If Pic.DateiEndung = "pdf" Then
                        bSaveDoc = True
                    Else
                        Pic.Insert()
                    End If
                Else
                    ' An existing row is only touched when its extension is empty. Rows that
                    ' already have one keep their stored metadata.
                    If Pic.DateiEndung = "" Then
                        Pic.DateiEndung = File_GetExt(Pic.filename)
                        If Pic.DateiEndung = "" Then
                            Pic.DateiEndung = File_GetExt(Pic.url)
                        End If
                        If Pic.DateiEndung = "pdf" Then
                            bSaveDoc = True
                        Else
                            Pic.Update()
                        End If
                    End If
                End If

                If bSaveDoc = True Then
                    ' A record filed as a document must not be passed to the picture download. The
                    ' parameter is ByVal, so only this call is affected.
                    bPicDownload = False
                    ' The document row is looked up by the same article and URL and reuses the
                    ' picture's GUID, so both refer to one item.
                    Dim dok As New Tab_ArtikelOMDDocuments(artOMD.IdentNr, OmdPic.url)
                    If dok.NoMatch = True Then
                        dok.GUID = Pic.GUID
                        dok.IdentNr = Pic.IdentNr
                        dok.url = Pic.url
                        dok.urlThumbnail = Pic.urlThumbnail
                        dok.type = Pic.type
                        dok.substituteId = Pic.substituteId
                        dok.description = Pic.description
                        dok.sortOrder = Pic.sortOrder
                        dok.size = Pic.size
                        dok.filename = Pic.filename
                        dok.OMDTime = Pic.OMDTime
                        dok.DownloadTime = Pic.DownloadTime
                        dok.Beschreibung = Pic.Beschreibung
                        dok.DateiEndung = Pic.DateiEndung
                        dok.Insert()
                    Else
                        dok.DateiEndung = Pic.DateiEndung
                        dok.Update()
                    End If
                End If

                ' The download works on Pic, which at this point exists in the table, because
                ' OMD_GetPicture reloads it there by GUID.
                If bPicDownload = True Then
                    Call SaveToArtikelOMD_Pictures_Download(Pic, sLFNr)

                End If
            End If

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Pictures_Download(ByVal pic As Tab_ArtikelOMDPictures, ByVal sLFNr As String) As ixneLiaResult

        ' Decides whether a picture must be fetched. A download is needed when there is no image
        ' id yet, when the id points to a missing Tab_Bilder row (the id is then reset to 0 and
        ' saved), or when the image file is missing. If the image file exists but its thumbnail
        ' does not, only the thumbnail is created.
        Dim res As New ixneLiaResult
        Dim bDownload As Boolean = False
        Const cFktName As String = "SaveToArtikelOMD_Pictures_Download"
        Try
            If pic.BildID = 0 Then
                bDownload = True
            Else
                Dim Bild As New Tab_Bilder(pic.BildID)
                If Bild.NoMatch = True Then
                    bDownload = True
                    pic.BildID = 0
                    pic.Update()

                Else
                    If Bild.File_IsExist() = True Then
                        If Bild.FileTh_IsExist = False Then
                            Call Cmd09_BMP.BMP_FileVerkleinern(Bild.FileFullName, Bild.FileFullNameTh, 0)

                        End If
                    Else
                        bDownload = True
                    End If
                End If
            End If
            If bDownload = True Then
                ' OMD_GetPicture builds a new instance and fetches a new token for each picture;
                ' its result is not checked here.
                OMD_GetPicture(sLFNr, pic.GUID)
            End If
        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Pictures_PDF(ByVal artOMD As Tab_ArtikelOMD, ByVal OmdPic As Tab_ArtikelOMDPictures) As ixneLiaResult

        ' Stores a PDF listed under pictures as a document row of type "picture" with a new GUID
        ' and the picture's metadata. For an existing row, only an empty description is filled
        ' from TypeBeschreibung.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Pictures_PDF"
        Try

            Dim dok As New Tab_ArtikelOMDDocuments(artOMD.IdentNr, OmdPic.url)
            If dok.NoMatch = True Then


                dok.GUID = GUID_Create()
                dok.IdentNr = artOMD.IdentNr
                dok.OMDTime = Date.Now
                dok.urlThumbnail = OmdPic.urlThumbnail
                dok.DateiEndung = OmdPic.DateiEndung
                dok.type = "picture"
                dok.description = OmdPic.description
                dok.sortOrder = OmdPic.sortOrder
                dok.size = OmdPic.size
                dok.filename = OmdPic.filename
                dok.Beschreibung = OmdPic.Beschreibung

                dok.Insert()
            Else
                If Len(dok.description) = 0 Then
                    dok.description = dok.TypeBeschreibung
                    dok.Update()
                End If
            End If

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function

    Private Function SaveToArtikelOMD_Documents(ByVal artOMD As Tab_ArtikelOMD _
                                                           , nodeBas As Xml.XmlNode) As ixneLiaResult

        ' Stores one document from a documents node. It is matched by article and URL. A new row
        ' gets a fresh GUID, an extension taken from the URL and, if the service sent no
        ' description, the type description. An existing row only has an empty description filled.
        ' SaveToArtikelOMD deletes the article's documents before the first documents node, so
        ' rows usually arrive here as new.
        Dim res As New ixneLiaResult
        Const cFktName As String = "SaveToArtikelOMD_Documents"
        Try
            Dim docNew As New Tab_ArtikelOMDDocuments
            For Each nodeD As Xml.XmlNode In nodeBas.ChildNodes
                Select Case nodeD.Name
                    Case "url"
                        docNew.url = nodeD.InnerText
                    Case "urlThumbnail"
                        docNew.urlThumbnail = nodeD.InnerText
                    Case "type"
                        docNew.type = nodeD.InnerText
                    Case "substituteId"
                        docNew.substituteId = c_bool(nodeD.InnerText)
                    Case "description"
                        docNew.description = nodeD.InnerText
                    Case "sortOrder"
                        docNew.sortOrder = c_int(nodeD.InnerText)
                    Case "size"
                        docNew.size = c_int(nodeD.InnerText)
                    Case "filename"
                        docNew.filename = nodeD.InnerText
                End Select
            Next

            Dim doc As New Tab_ArtikelOMDDocuments(artOMD.IdentNr, docNew.url)
            If doc.NoMatch = True Then


                doc = docNew
                doc.GUID = GUID_Create()
                doc.IdentNr = artOMD.IdentNr
                doc.OMDTime = Date.Now
                doc.DateiEndung = File_GetExt(doc.url)
                If Len(doc.description) = 0 Then
                    doc.description = doc.TypeBeschreibung
                End If

                doc.Insert()
            Else
                If Len(doc.description) = 0 Then
                    doc.description = doc.TypeBeschreibung
                    doc.Update()
                End If
            End If

        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res
    End Function


    Public Function getData(ByVal sArtikelNr As String, ByVal sDatapackage As String, ByVal sConsumerID As String, ByRef sRetJson As String) As ixneLiaResult
        ' Runs one product request and returns the body through sRetJson. On status 200 it returns
        ' the JSON with isOK True. Otherwise ErrorMsg holds the numeric status, its description,
        ' the transport error and the body, in that order. GetByArtikelNr relies on the status
        ' coming first. The body is returned in both cases. The Catch keeps any exception in
        ' ErrorMsg.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "getData"
        Try
            Dim bToken As Boolean = False

            ' For these two supplier groups the product path must end in "/bySupplierPID". The
            ' Like check makes the change happen once, after which it is saved on the supplier
            ' row.
            Select Case mLF.OMD_LFGrp
                Case "GC-Gruppe", "Karl Beispiel"
                    If Not mLF.OMD_Url Like "*/bySupplierPID" Then
                        mLF.OMD_Url += "/bySupplierPID"
                        mLF.Update()
                    End If

            End Select
            Dim sUrl = Uri.EscapeUriString(mLF.OMD_Url)

            ' RestSharp sends the parameters added below as query string values of this GET
            ' request. customerId is only added when a customer id is known.
            Dim client = New RestClient(sUrl)
            Dim request = New RestRequest("", Method.GET)
            request.AddHeader("authorization", "Bearer " & mToken)
            request.AddHeader("cache-control", "no-cache")
            request.AddParameter("supplierPid", sArtikelNr)
            request.AddParameter("datapackage", sDatapackage)
            If Len(sConsumerID) Then

                request.AddParameter("customerId", sConsumerID)
            End If
            Dim response = client.Execute(request)
            If response.StatusCode = 200 Then
                sRetJson = response.Content.ToString()
                ret.isOK = True
                bToken = True
            Else
                ' Numeric status code first, as used by the 404 check in GetByArtikelNr.
                ret.ErrorMsg = response.StatusCode & " " & response.StatusDescription & " " & response.ErrorMessage & " " & response.Content.ToString()
                sRetJson = response.Content.ToString()
                DebugInfo_add(ret.ErrorMsg)
            End If
            DebugInfo_add("getData " & sArtikelNr & ", " & sDatapackage & ", Statuscode: " & response.StatusCode & ", " & response.StatusDescription & ", Response-Len: " & Len(sRetJson))

        Catch ex As Exception
            DebugInfo_add(ex.Message)
            ret.ErrorMsg = ex.Message
        End Try
        Return ret
    End Function


    Public Function File_Download1(ByVal sURL As String, ByVal sZFile As String) As ixneLiaResult
        ' Authenticated download: GET with bearer token, cache-control and optional customerId. On
        ' status 200 the raw response bytes are written to sZFile. Any other status leaves the
        ' file as it was and puts the status into ErrorMsg.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "DownloadFile"
        Try
            ' RestSharp - https://restsharp.dev/getting-started/getting-started.html

            Dim client = New RestClient(sURL)
            Dim request = New RestRequest("", Method.GET)
            request.AddHeader("authorization", "Bearer " & mToken)
            request.AddHeader("cache-control", "no-cache")
            If Len(mConsumerID) Then

                request.AddParameter("customerId", mConsumerID)
            End If

            Dim sRetJson As String = ""

            Dim response = client.Execute(request)
            If response.StatusCode = 200 Then

                File_Write(sZFile, response.RawBytes)
                ret.isOK = True

            Else
                ret.ErrorMsg = response.StatusCode & " " & response.StatusDescription
            End If

            DebugInfo_add("DownloadFile Statuscode: " & response.StatusCode & " " & sZFile)

        Catch ex As Exception
            DebugInfo_add(ex.Message)
            ret.ErrorMsg = ex.Message
        End Try
        Return ret
    End Function

    Public Function File_Download2(ByVal sURL As String, ByVal sZFile As String) As ixneLiaResult
        ' Plain download without token or customer id. The target is deleted first, so the
        ' existence check afterwards reflects this download only. DownloadFile throws on failure,
        ' and the Catch turns that into ErrorMsg.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "DownloadFile"
        Try

            Call File_Delete(sZFile)
            My.Computer.Network.DownloadFile(
              sURL, sZFile)
            If File_isExist(sZFile) = True Then
                ret.isOK = True
            Else
                ret.ErrorMsg = "Datei konnte nicht heruntergeladen werden!"
            End If

        Catch ex As Exception
            DebugInfo_add(ex.Message)
            ret.ErrorMsg = ex.Message
        End Try
        Return ret
    End Function

    Public Function getToken(ByVal sLFNr As String) As ixneLiaResult
        ' Requests a fresh token through getTokenU on every call and reports isOK True when a
        ' non-empty token arrived. mToken is a property passed ByRef; VB copies the value back
        ' after the call, so the token set inside getTokenU lands in mToken.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "getToken"
        Try
            Dim bToken As Boolean = False
            Dim sIdent_Token As String = ""
            Dim sIdent_RefreshToken As String = ""
            Dim sIdent_AccessTokenDate As String = ""

            Dim bnewToken As Boolean = True

            If bnewToken = True Then
                Dim sExp As String = ""
                ret = getTokenU(sExp, mToken)
                If Len(mToken) Then
                    ret.isOK = True
                End If
            Else
                Dim sID As String
                If Len(mUsername) Then
                    sID = mUsername
                Else
                    sID = mClient_id
                End If
                sIdent_Token = "OMD" & sLFNr & "_" & sID & "_T"
                sIdent_RefreshToken = "OMD" & sLFNr & "_" & sID & "_RT"
                sIdent_AccessTokenDate = "OMD" & sLFNr & "_" & sID & "_AT"
                If Len(mToken) = 0 Then
                    mToken = str_Entschluesseln(Tab_Stdrdwerte.getWert(sIdent_Token), KriptKey)
                End If
                If Len(mToken) Then
                    If c_Date(Tab_Stdrdwerte.getWert(sIdent_AccessTokenDate)) < Date.Now.AddMinutes(-5) Then
                        bToken = True
                    End If
                Else
                    bToken = True
                End If
                bToken = True
                If bToken = True Then
                    Dim sExp As String = ""
                    ret = getTokenU(sExp, mToken)
                    If Len(mToken) Then
                        Call Tab_Stdrdwerte.setWert(sIdent_Token, str_Verschluesseln(mToken, KriptKey))
                        Dim oOUTDate As Date = Date.Now.AddSeconds(c_lng(sExp) - 5 * 60)
                        Dim oOutDateStr = Format_DateTime(oOUTDate)
                        Call Tab_Stdrdwerte.setWert(sIdent_AccessTokenDate, oOutDateStr)
                        ret.isOK = True

                    End If

                End If
            End If

        Catch ex As Exception
            DebugInfo_add(ex.Message)
            ret.ErrorMsg = ex.Message

        End Try
        Return ret
    End Function

    Public Function getTokenU(ByRef sRetExpires_in As String, ByRef sRetToken As String) As ixneLiaResult

        ' Sends the token request and returns the access token and its lifetime through the ByRef
        ' arguments. The token is cleared first, so any failure leaves it empty, which is what
        ' callers test. RestSharp sends the parameters as a form-encoded POST body. Client secret,
        ' scope and username/password are only included when set.
        Dim ret As New ixneLiaResult
        Const cFktName As String = "getTokenV2"
        sRetToken = ""
        Try
            Dim sFileToken As String = cEinst.PathTemp & "OMD_Token.json"

            Dim sBody As String = ""
            Dim bToken As Boolean = False
            Dim statusCodeToken As String = ""

            ' Replaces the callback for the whole process, so every later request in the process
            ' uses it. It accepts a certificate only when there are no policy errors. The TLS 1.2
            ' setting below is likewise process-wide.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, certificate As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) policyErrors = SslPolicyErrors.None

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            Dim clientT = New RestClient(mLF.OMD_UrlToken)
            Dim requestT = New RestRequest("", Method.POST)

            requestT.AddHeader("cache-control", "no-cache")
            Dim sBodySend = "grant_type=" & mGrant_type & "&client_id=" & mClient_id
            requestT.AddParameter("grant_type", mGrant_type)
            requestT.AddParameter("client_id", mClient_id)
            If Len(mClient_secret) Then
                sBodySend = sBodySend & "&client_secret=" & mClient_secret
                requestT.AddParameter("client_secret", mClient_secret)

            End If
            If c_len(mLF.OMD_scope) > 0 Then
                sBodySend = sBodySend & "&scope=" & mLF.OMD_scope
                requestT.AddParameter("scope", mLF.OMD_scope)

            End If

            ' Adds a tab and the customer id to the user name. Because the field itself changes, a
            ' further call on the same instance would append them again.
            If mLFGrp.OMD_TokenUserAddKundenNr Then
                mUsername = mUsername & vbTab & mConsumerID
            End If
            If Len(mUsername) Then
                sBodySend = sBodySend & "&username=" & mUsername & "&password=" & mPassword
                requestT.AddParameter("username", mUsername)
                requestT.AddParameter("password", mPassword)
            End If

            Dim responseToken = clientT.Execute(requestT)

            ' The status enum is stored as its number in text form. "0" means no HTTP response
            ' arrived, so the transport error message is reported instead of a status.
            statusCodeToken = responseToken.StatusCode
            If statusCodeToken = 200 Then
                sBody = responseToken.Content.ToString()
                ' The raw token response is kept in the temp folder as OMD_Token.json.
                File_WriteAllText(sFileToken, sBody, False)
                bToken = True
            ElseIf statusCodeToken = "0" Then
                ret.isOK = False
                ret.ErrorMsg = "GetToken " & responseToken.ErrorMessage
                DebugInfo_add("getToken " & ret.ErrorMsg)
            Else
                ret.isOK = False
                ret.ErrorMsg = "GetToken " & statusCodeToken & " " & responseToken.StatusDescription
                DebugInfo_add("getToken " & ret.ErrorMsg)

            End If
            If bToken = True Then
                ' If the JSON lacks "access_token", GetValue returns Nothing and ToString throws.
                ' The Catch records the message and the token stays empty.
                Dim jobj As JObject = JObject.Parse(responseToken.Content)
                sRetToken = jobj.GetValue("access_token").ToString
                sRetExpires_in = jobj.GetValue("expires_in").ToString
            End If

        Catch ex As Exception
            DebugInfo_add(ex.Message)
            ret.ErrorMsg = ex.Message

        End Try
        Return ret
    End Function
    Public Function getToken_Refresh() As String
        ' Alternative token request that posts a hand-built form body with grant type, client id
        ' and secret, without scope or user credentials. It returns the access token, or an empty
        ' string on any failure. Errors are only logged.
        Dim ret As String = ""
        Const cFktName As String = "getToken_Refresh"
        Try
            Dim sFileToken As String = cEinst.PathTemp & "OMD_Token.json"

            Dim sBody As String = ""
            Dim bToken As Boolean = False
            Dim statusCodeToken As String = ""

            System.Net.ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, certificate As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) policyErrors = SslPolicyErrors.None
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            Dim clientT = New RestClient(mLF.OMD_UrlToken)
            Dim requestT = New RestRequest("", Method.POST)

            requestT.AddHeader("cache-control", "no-cache")
            requestT.AddHeader("content-type", "application/x-www-form-urlencoded")

            Dim body = "grant_type=" & mGrant_type & "&client_id=" & mClient_id & "&client_secret=" & mClient_secret
            requestT.AddParameter("application/x-www-form-urlencoded", body, ParameterType.RequestBody)

            Dim responseToken = clientT.Execute(requestT)

            statusCodeToken = responseToken.StatusCode
            If statusCodeToken = 200 Then
                sBody = responseToken.Content.ToString()
                File_WriteAllText(sFileToken, sBody, False)
                bToken = True
            Else

            End If
            DebugInfo_add("getToken Statuscode: " & statusCodeToken & " " & responseToken.StatusDescription)
            If bToken = True Then
                Dim jobj As JObject = JObject.Parse(responseToken.Content)
                ret = jobj.GetValue("access_token").ToString
            End If

        Catch ex As Exception
            DebugInfo_add(ex.Message)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Stand-alone connection test with fixed endpoints and credentials. It gets a token, then
    ''' requests one product with the query string built by hand, and writes both responses to
    ''' OMD_Token.json and OMD_Daten.json in the temp folder. Failures only go to the debug log.
    ''' </summary>
    Public Sub omdTest_GC()
        Try
            Dim sUmgebung As String = ""
            Dim sTokenUrl As String = ""
            Dim sUrl As String = ""
            Dim sDatapackage = ""
            Dim sConsumerID As String = ""
            Dim sArtikelNr As String = ""

            Dim sFileToken As String = cEinst.PathTemp & "OMD_Token.json"
            Dim sFileData As String = cEinst.PathTemp & "OMD_Daten.json"
            Dim UsernameVK As String = ""
            sDatapackage = "basic|additional|prices"
            ' This assignment wins. It already carries the parameter name because it is pasted
            ' directly into the query string below.
            sDatapackage = "datapackage=basic"

            sTokenUrl = "https://api.distributors-network.com/omd/authentication/getAuthToken"
            sUrl = "https://api.distributors-network.com/omd/v1.0/product/bySupplierPID"
            sConsumerID = "<CUSTOMER_ID>"
            sArtikelNr = "SUBW255"
            Dim Client_Secret = "<CLIENT_SECRET>"

            Dim sBody As String = ""
            Dim bToken As Boolean = False
            Dim statusCodeToken As String = ""

            System.Net.ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, certificate As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) policyErrors = SslPolicyErrors.None
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            Dim clientT = New RestClient("https://api.distributors-network.com/omd/authentication/getAuthToken")
            Dim requestT = New RestRequest("", Method.POST)

            requestT.AddHeader("cache-control", "no-cache")
            requestT.AddHeader("content-type", "application/x-www-form-urlencoded")

            Dim body = "grant_type=client_credentials&client_id=<CLIENT_ID>&client_secret=" & Client_Secret
            requestT.AddParameter("application/x-www-form-urlencoded", body, ParameterType.RequestBody)

            Dim responseToken = clientT.Execute(requestT)

            statusCodeToken = responseToken.StatusCode
            If statusCodeToken = 200 Then
                sBody = responseToken.Content.ToString()
                File_WriteAllText(sFileToken, sBody, False)
                bToken = True
            Else

            End If
            DebugInfo_add("Statuscode: " & statusCodeToken & " " & responseToken.StatusDescription)
            If bToken = True Then
                Dim jobj As JObject = JObject.Parse(responseToken.Content)
                Dim Token = jobj.GetValue("access_token").ToString
                sUrl = sUrl & "?supplierPid=" & sArtikelNr _
                               & "&" & sDatapackage _
                               & "&customerId=" & sConsumerID


                Dim client = New RestClient(sUrl)
                Dim request = New RestRequest("", Method.GET)
                request.AddHeader("authorization", "Bearer " & Token)
                request.AddHeader("cache-control", "no-cache")

                Dim responses = client.Execute(request)

                If responses.StatusCode = 200 Then
                    sBody = responses.Content.ToString()
                    File_WriteAllText(sFileData, sBody, False)
                    bToken = True
                Else
                    DebugInfo_add("Statuscode: " & responses.StatusCode & " " & responses.StatusDescription)
                End If

            End If

        Catch ex As Exception

            DebugInfo_add(ex.Message)
        End Try
    End Sub


    Public Function Copy_OMD2Artikel(ByVal sIdentNr) As ixneLiaResult
        ' Copies the stored OMD row into the article. It sets supplier, article number, price
        ' unit, order unit, texts, and, for new articles or when prices are present, the price
        ' chain gross → net → discount → EK → VK2 → markup. Existing manufacturer number, EAN and
        ' matchcode are kept unless empty or import markers. The search index is refreshed before
        ' saving. Nothing happens when there is no OMD row.
        Dim res As New ixneLiaResult
        Const cFktName As String = "Copy_OMD2Artikel"
        Try

            Dim artOMD As New Tab_ArtikelOMD(sIdentNr)
            If artOMD.NoMatch = False Then

                Dim art As New Tab_Artikel(sIdentNr)
                Dim VPEalt = art.VPE
                ' The previous VPE is kept for the price rescale below. Zero counts as 1, so the
                ' division in the OPTVK_VK_BLEIBT case never divides by zero.
                If VPEalt = 0 Then
                    VPEalt = 1
                End If
                art.LfKennz = artOMD.LfKennz
                art.ArtikelNr = artOMD.supplierPid
                ' The price unit comes from the list price basis, then the recommended price
                ' basis. If both are 0 the old PE is kept, and a PE of 0 becomes 1.
                Dim d As Double = artOMD.pri_listPrice_basis
                If d = 0 Then
                    d = artOMD.pri_rrp_basis
                End If
                If d <> 0 Then
                    art.PE = d
                End If
                If art.PE = 0 Then
                    art.PE = 1
                End If

                d = artOMD.add_minOrderQuantity
                If d <> 0 Then
                    art.VPE = d
                End If
                If art.VPE = 0 Then
                    art.VPE = 1
                End If
                ' Whatever the minimum order quantity was, VPE ends as 1 here, and every price
                ' below is computed with VPE = 1.
                art.VPE = 1
                ' The unit comes from the list price first and the net price second; if both give
                ' nothing, the article unit is left unchanged.
                Dim sME = Get_ME(artOMD.pri_listPrice_ME)
                If Len(sME) = 0 Then
                    sME = Get_ME(artOMD.pri_netPrice_ME)

                End If
                If Len(sME) Then
                    art.pME = sME
                End If
                art.Langtext = c_langtext(artOMD.des_productDescr)

                If mHTMLRichtext Then
                    art.Langtext = Plaintext_AddDiv(art.Langtext)
                End If
                art.CuGewicht = 0
                art.Kurztext1 = artOMD.des_shorttext1
                art.Kurztext2 = artOMD.des_shorttext2
                ' Only when the service sent neither short text are both filled from the short
                ' description, using str_VorneTeilen with a length of 40.
                If Len(art.Kurztext1 & art.Kurztext2) = 0 Then
                    Dim s = artOMD.bas_productShortDescr
                    art.Kurztext1 = str_VorneTeilen(s, 40)
                    art.Kurztext2 = str_VorneTeilen(s, 40)
                End If

                If art.NoMatch = True Then  ' neuer Artikel

                    art.Grp = "OMD"
                    ' Gross falls back to the recommended price, and each of gross and net fills
                    ' the other when it is 0. List 0, RRP 0, net 80 gives gross 80 and net 80.
                    ' List 120, net 0 gives net 120.
                    art.BruttoPreis = artOMD.pri_listPrice
                    If art.BruttoPreis = 0 Then
                        art.BruttoPreis = artOMD.pri_rrp
                    End If
                    art.NettoPreis = artOMD.pri_netPrice
                    If art.BruttoPreis = 0 Then
                        art.BruttoPreis = art.NettoPreis
                    ElseIf art.NettoPreis = 0 Then
                        art.NettoPreis = art.BruttoPreis
                    End If

                    ' Each step uses the one before it: discount from gross and net, EK from net
                    ' with PE, VPE and extra costs, VK2 from gross, then the markup and its amount
                    ' from EK and VK2.
                    art.Rabatt = r_rabattsatz(art.BruttoPreis, art.NettoPreis)
                    art.EK = r_Netto2EK(art.NettoPreis, art.PE, art.VPE, art.ZusKostenDM, art.ZusKostensatz)
                    art.VK2 = r_Brutto2VK(art.BruttoPreis, art.PE, art.VPE)
                    art.Aufschlag = r_Zuschlsatz(art.EK, art.VK2, 0)
                    art.AufschlagDM = art.VK2 - art.EK

                Else        ' vorhandener Artikel
                    Dim bPriceAvailable As Boolean = False
                    ' Existing articles keep all their prices when the service sent no positive
                    ' price.
                    If artOMD.pri_listPrice > 0 Or artOMD.pri_rrp > 0 Or artOMD.pri_netPrice > 0 Then
                        bPriceAvailable = True
                    End If
                    If bPriceAvailable = True Then
                        art.BruttoPreis = artOMD.pri_listPrice
                        If art.BruttoPreis = 0 Then
                            art.BruttoPreis = artOMD.pri_rrp
                        End If
                        art.NettoPreis = artOMD.pri_netPrice
                        If art.BruttoPreis = 0 Then
                            art.BruttoPreis = art.NettoPreis
                        ElseIf art.NettoPreis = 0 Then
                            art.NettoPreis = art.BruttoPreis
                        End If
                        art.Rabatt = r_rabattsatz(art.BruttoPreis, art.NettoPreis)
                        art.EK = r_Netto2EK(art.NettoPreis, art.PE, art.VPE, art.ZusKostenDM, art.ZusKostensatz)
                        ' OPTVK_AUFSCHLAG_BLEIBT rebuilds VK2 from the new EK and the old markup.
                        ' OPTVK_VK_BLEIBT keeps VK2, rescaled if the VPE changed, and recomputes
                        ' the markup; for example VK2 10 with old VPE 5 and new VPE 1 becomes
                        ' r_div(10 * 1, 5). OPTVK_VK_AN_BRUTTO_ANPASSEN derives VK2 from the gross
                        ' price like a new article.
                        Select Case mOptVK
                            Case OPTVK_AUFSCHLAG_BLEIBT
                                art.VK2 = r_VK(art.EK, art.Aufschlag)

                            Case OPTVK_VK_BLEIBT
                                If VPEalt <> art.VPE Then
                                    art.VK2 = r_div(art.VK2 * art.VPE, VPEalt)
                                End If
                                art.Aufschlag = r_Zuschlsatz(art.EK, art.VK2, 0)
                            Case OPTVK_VK_AN_BRUTTO_ANPASSEN

                                art.VK2 = r_Brutto2VK(art.BruttoPreis, art.PE, art.VPE)
                                art.Aufschlag = r_Zuschlsatz(art.EK, art.VK2, 0)
                        End Select

                        art.AufschlagDM = art.VK2 - art.EK
                        art.Stand = Date.Today
                    End If
                    ' For existing articles the price including VAT is recalculated from VK2 and
                    ' the standard value "MwSt2", even when no new prices arrived.
                    Dim dMwST As Double = c_dbl(Tab_Stdrdwerte.getWert("MwSt2"))
                    art.VKInclMwSt = r_VK(art.VK2, dMwST)
                End If
                If art.WerksNr = "" Then
                    art.WerksNr = artOMD.manufacturerPid
                End If
                If art.EAN = "" Then
                    art.EAN = artOMD.gtin
                End If
                ' Only empty matchcodes and the import markers are replaced, so a matchcode
                ' entered by hand survives. Option Compare Text makes the comparison
                ' case-insensitive.
                If art.Matchcode = "" Or art.Matchcode = "IDS-Import" Or art.Matchcode = "OMD not found" Then
                    art.Matchcode = "OMD-Import"
                End If
                art.IDX_Refresh(mArtikelVolltextMitBemerkungenIntern)
                If art.NoMatch = True Then
                    ' A new article gets the current supplier's code, replacing the one copied
                    ' from the OMD row above.
                    art.LfKennz = mLF.Kennzeichen
                    art.Insert()
                Else
                    art.Update()
                End If
            End If


        Catch ex As Exception
            res.ErrorMsg = ex.Message
            DebugInfo_add(ex.Message)
        End Try
        Return res

    End Function

    Public Function Get_ME(ByVal sOMDME As String) As String
        ' Maps an OMD unit code to the article unit text. The supplier list wins. Otherwise a
        ' fixed table translates known codes, and any other code is returned unchanged, so an
        ' empty result only comes from an empty input. Exceptions are swallowed and ret is
        ' returned as it stood.
        Dim ret As String = ""
        Const cFktName As String = "Get_ME"
        Try
            ret = mTAB_MEList.GetME(sOMDME)
            If ret = "" Then

                Select Case sOMDME.ToUpper
                    Case "CMK"
                        ret = "cm²"
                    Case "CMQ"
                        ret = "cm³"
                    Case "CMT"
                        ret = "cm"
                    Case "DZN"
                        ret = "Dtz"
                    Case "GRM"
                        ret = "g"
                    Case "HLT"
                        ret = "HL"
                    Case "KGM"
                        ret = "kg"
                    Case "LTR"
                        ret = "l"
                    Case "MMT"
                        ret = "ml"
                    Case "MTK"
                        ret = "m²"
                    Case "MTQ"
                        ret = "m³"
                    Case "MTR"
                        ret = "m"
                    Case "PCE"
                        ret = "Stck"
                    Case "PR"
                        ret = "Paar"
                    Case "SET"
                        ret = "Satz"
                    Case "TNE"
                        ret = "To"
                    Case Else
                        ret = sOMDME
                End Select
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function

    Public Function c_langtext(ByVal Text As String) As String
        ' Prepares a long text for the article. Unless rich text is on, "<br />" becomes a line
        ' break. The two-character sequence backslash-n always becomes a line break, so "a\nb"
        ' turns into "a", CRLF, "b".
        Dim ret As String = ""
        Const cFktName As String = "c_langtext "
        Try
            ret = c_str(Text)
            If mHTMLRichtext = False Then
                ret = Replace(ret, "<br />", vbCrLf)
            End If

            ret = Replace(ret, "\n", vbCrLf)
            ret = c_str(ret)
        Catch ex As Exception

        End Try
        Return ret
    End Function

End Class
