''' <summary>
''' Tab_Bilder adds an import routine and file-path properties on top of Tab_Bilder_Base. Import
''' looks up the row whose Bildname equals the GUID and copies the source file into a per-day folder
''' under ImagePath. It then writes two .jpg files from the source, fills the record's fields,
''' inserts or updates the row, and reads it back to return its ID. ImagePath, SubPath, FileFullName
''' and FileFullNameTh build paths from dbMaterial.PathMDB and the stored BildPfad, and the two
''' existence properties test those paths.
''' </summary>
Public Class Tab_Bilder
    Inherits Tab_Bilder_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _ID As Integer)
        MyBase.New(_ID)
    End Sub
    ''' <summary>
    ''' Returns the ID of the stored row. The result is 0 when the copy fails, when the read-back
    ''' finds nothing, or when any exception is raised. An existing row with the same Bildname is
    ''' updated, not duplicated.
    ''' </summary>
    Public Overloads Shared Function Import(ByVal sQFilename As String, ByVal sGUID As String, ByVal sBildnameUser As String, ByVal sGrp As String, ByVal sBeschreibung As String, ByVal iThumpSize As Integer) As Integer
        Dim iID As Integer = 0
        Try
            Dim DB As New Tab_Bilder

            If iThumpSize = 0 Then iThumpSize = 64

            ' This lookup sets NoMatch, which later decides between Insert and Update. Single
            ' quotes are doubled so the GUID stays inside the quoted filter literal.
            DB.ReadByFilter("Bildname = '" & Replace(sGUID, "'", "''") & "'", "")

            DB.BildName = sGUID    'ohne Extension!
            DB.BildType = File_GetExt(sQFilename)
            ' Every read of SubPath uses today's date and creates folders. The copy lands at
            ' ImagePath & "BildYYYY\MM-dd\" & GUID & "_Orig." & extension.
            Dim sOrig As String = DB.ImagePath & DB.SubPath & DB.BildName & "_Orig." & DB.BildType


            ' The derived files are written and the database is touched only when this copy
            ' succeeds.
            If File_Copy(sQFilename, sOrig) Then
                Dim sDest As String = DB.ImagePath & DB.SubPath & DB.BildName & ".jpg"


                ' The main file always gets a .jpg name whatever BildType is, and it is written at
                ' size 640. BildPfad will point at this file.
                Cmd09_BMP.BMP_FileVerkleinern(sQFilename, sDest, 640)

                Dim sTh As String = DB.ImagePath & DB.SubPath & DB.BildName & "_th.jpg"
                ' The "_th.jpg" name is the one FileFullNameTh rebuilds from BildPfad, so the two
                ' must stay in step.
                Cmd09_BMP.BMP_FileVerkleinern(sQFilename, sTh, iThumpSize)

                DB.BildNameUser = sBildnameUser

                DB.BildGrp = sGrp
                DB.Beschreibung = sBeschreibung
                ' BildPfad is stored relative to ImagePath, so FileFullName only has to prefix it.
                DB.BildPfad = DB.SubPath & DB.BildName & ".jpg"

                ' Size is measured on the 640 .jpg, not on the "_Orig" copy.
                DB.Size = File_getSize_KB(sDest)

                If DB.NoMatch Then
                    '################################################################################################################
                    ' Insert bzw. Update
                    '################################################################################################################
                    DB.Insert()
                Else
                    DB.Update()
                End If

                'Kontrolle und Rückgabe Id
                Dim sFilter As String = "Bildname = '" & Replace(DB.BildName, "'", "''") & "'"
                ' The ID is taken from a fresh lookup by BildName rather than from the object that
                ' was just saved.
                DB = New Tab_Bilder
                DB.ReadByFilter(sFilter, "")
                If DB.NoMatch = False Then
                    iID = DB.ID
                End If
            End If

        Catch ex As Exception
        End Try
        Return iID
    End Function

    '###########################################################################################
    ' BildPath: Path zum Bild Directory
    '   aus den globalen Einstellungen
    '###########################################################################################
    Public ReadOnly Property ImagePath As String
        Get
            Dim sQ As String = ""
            Try
                ' 2024-12-20 umgestellt
                sQ = dbMaterial.PathMDB & "Bilder\"

            Catch ex As Exception
            End Try
            ' Returns "" if building the path from dbMaterial.PathMDB throws.
            Return sQ
        End Get
    End Property
    '###########################################################################################
    ' SubPath:  
    '   relativer Pfad zur orig. Datei
    '   for Insert
    '###########################################################################################
    Public ReadOnly Property SubPath As String
        Get
            Dim sAnswer As String = ""
            Dim sQ As String = ""
            Dim sFilename As String = ""
            Try
                ' Creates each folder level in turn: ImagePath, then BildYYYY, then MM-dd. Only
                ' the relative part "BildYYYY\MM-dd\" is returned. On an exception the result is
                ' "".
                sQ = ImagePath
                'Nur als precaution!  lieber an Bilddir denken!
                sAnswer = Path_Create(sQ)
                sQ = sQ & "Bild" & Format(Today, "yyyy") & "\"
                sAnswer = Path_Create(sQ)
                sQ = sQ & Format(Today, "MM") & "-" & Format(Today, "dd") & "\"
                sAnswer = Path_Create(sQ)

                'Rückgabe:   ## zum Abspeichern
                Dim s As String = "Bild" & Format(Today, "yyyy") & "\" + Format(Today, "MM") & "-" & Format(Today, "dd") & "\"
                sAnswer = s
            Catch ex As Exception
            End Try
            Return sAnswer
        End Get
    End Property


    Public ReadOnly Property FileFullNameTh() As String
        Get
            Dim sAnswer As String = ""
            Try
                ' 20220112 ergänzt: _th -> Tab_Bilder.FileFullNameTh
                sAnswer = ImagePath & File_GetPath(BildPfad) & File_GetName(BildPfad) & "_th." & File_GetExt(BildPfad)
            Catch ex As Exception
            End Try
            Return sAnswer
        End Get
    End Property
    Public ReadOnly Property FileFullName() As String
        Get
            Dim sAnswer As String = ""
            Try
                sAnswer = ImagePath & BildPfad
            Catch ex As Exception
            End Try
            Return sAnswer
        End Get
    End Property

    Public ReadOnly Property FileTh_IsExist As Boolean
        Get
            Dim bAnswer As Boolean = False
            Try
                ' Both existence properties return False when building the path or checking the
                ' file throws.
                bAnswer = modAf.File_isExist(FileFullNameTh)
            Catch ex As Exception
            End Try
            Return bAnswer
        End Get
    End Property

    ' 20220112 ergänzt: gibt TRUE zurück wenn File existiert
    Public ReadOnly Property File_IsExist As Boolean
        Get
            Dim bAnswer As Boolean = False
            Try
                bAnswer = modAf.File_isExist(FileFullName)
            Catch ex As Exception
            End Try
            Return bAnswer
        End Get
    End Property
End Class
